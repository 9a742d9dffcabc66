// Stand-in for the CAD program's drawing database (Autodesk.AutoCAD.DatabaseServices.Database):
// objects kept in memory by handle, saved to and read from the stand-in's own file format
// (a binary serialization of its objects), with the host services and system variables.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using Autodesk.AutoCAD.Runtime;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum DwgVersion { AC1024, AC1027, Current = AC1027 }

    public enum DuplicateRecordCloning { Ignore, Replace }

    /// <summary>Handed to a deep clone; the stand-in keeps no pairs of source and copy ids (nothing reads them).</summary>
    public sealed class IdMapping { }

    public static partial class SymbolUtilityServices
    {
        public static ObjectId GetBlockModelSpaceId(Database database)
        {
            return ((BlockTable)database.Lookup(Database.BlockTableHandle))[BlockTableRecord.ModelSpace];
        }
    }

    public enum OpenMode { ForRead, ForWrite }

    public enum FindFileHint { Default }

    [Serializable]
    public struct Handle
    {
        private readonly long value;

        public Handle(long value) { this.value = value; }

        public long Value { get { return value; } }

        public override string ToString() { return value.ToString("X"); }
    }

    /// <summary>Names one object of one database; only the handle is written to a file.</summary>
    [Serializable]
    public partial struct ObjectId : ISerializable
    {
        private readonly Database database;
        private readonly long handle;

        internal ObjectId(Database database, long handle) { this.database = database; this.handle = handle; }

        private ObjectId(SerializationInfo info, StreamingContext context)
        {
            handle = info.GetInt64("h");
            database = handle == 0 ? null : context.Context as Database;
        }

        void ISerializable.GetObjectData(SerializationInfo info, StreamingContext context) { info.AddValue("h", handle); }

        public static ObjectId Null { get { return new ObjectId(); } }

        public bool IsNull { get { return database == null; } }

        public Database Database { get { return database; } }

        public Handle Handle { get { return new Handle(handle); } }

        internal long Value { get { return handle; } }

        /// <summary>Handed to the COM automation as the object's number: here its handle.</summary>
        public IntPtr OldIdPtr { get { return new IntPtr(handle); } }

        public long OldId { get { return handle; } }

        public bool IsValid { get { return database != null && database.Lookup(handle) != null; } }

        public RXClass ObjectClass
        {
            get
            {
                DBObject obj = database == null ? null : database.Lookup(handle);
                return obj == null ? null : RXObject.GetClass(obj.GetType());
            }
        }

        /// <summary>Opens the object through the top transaction, or directly when none is open.</summary>
        public DBObject GetObject(OpenMode mode) { return GetObject(mode, false); }

        public DBObject GetObject(OpenMode mode, bool openErased)
        {
            if (database != null && database.TransactionManager.TopTransaction != null)
                return database.TransactionManager.TopTransaction.GetObject(this, mode, openErased);
            DBObject obj = database == null ? null : database.Lookup(handle);
            if (obj == null)
                throw new Exception(ErrorStatus.NullObjectId);
            return obj;
        }

        public static bool operator ==(ObjectId a, ObjectId b) { return a.database == b.database && a.handle == b.handle; }

        public static bool operator !=(ObjectId a, ObjectId b) { return !(a == b); }

        public override bool Equals(object obj) { return obj is ObjectId && this == (ObjectId)obj; }

        public override int GetHashCode() { return handle.GetHashCode(); }

        public override string ToString() { return "(" + handle + ")"; }
    }

    /// <summary>Enumerates by index, so ids removed while enumerating shift the rest down, as in
    /// the CAD program's own collection.</summary>
    public partial class ObjectIdCollection : IEnumerable, IDisposable
    {
        private readonly List<ObjectId> ids = new List<ObjectId>();

        public ObjectIdCollection() { }

        public ObjectIdCollection(ObjectId[] values) { ids.AddRange(values); }

        public int Count { get { return ids.Count; } }

        public ObjectId this[int index] { get { return ids[index]; } }

        public int Add(ObjectId value) { ids.Add(value); return ids.Count - 1; }

        public void Remove(ObjectId value) { ids.Remove(value); }

        public void Clear() { ids.Clear(); }

        public IEnumerator GetEnumerator()
        {
            for (int i = 0; i < ids.Count; i++)
                yield return ids[i];
        }

        public void Dispose() { }
    }

    public sealed partial class Database : IDisposable
    {
        // A new drawing's own objects take the first handles; objects added later start at 100 (hex),
        // so handles in scripts stay put when more default objects are added here.
        internal const long BlockTableHandle = 1, RegAppTableHandle = 2, NamedObjectsHandle = 3, LayerTableHandle = 5, TableStyleDictionaryHandle = 7;
        private const long FirstAddedHandle = 0x100;

        private Dictionary<long, DBObject> objects = new Dictionary<long, DBObject>();
        private long nextHandle = 1;
        private FileStream file;

        public Database() : this(true, true) { }

        public Database(bool buildDefaultDrawing, bool noDocument)
        {
            TransactionManager = new TransactionManager(this);
            if (!buildDefaultDrawing)
                return;
            AddObject(new BlockTable());
            AddObject(new RegAppTable());
            AddObject(new DBDictionary());
            ((BlockTable)objects[BlockTableHandle]).Add(new BlockTableRecord { Name = BlockTableRecord.ModelSpace });
            AddObject(new LayerTable());
            ((LayerTable)objects[LayerTableHandle]).Add(new LayerTableRecord { Name = "0" });
            ((DBDictionary)objects[NamedObjectsHandle]).SetAt("ACAD_TABLESTYLE", new DBDictionary());
            if (DefaultDrawingBuilding != null)
                DefaultDrawingBuilding(this);
            nextHandle = FirstAddedHandle;
        }

        /// <summary>Lets the add-ons put their own default objects into each new drawing (below handle 100 hex).</summary>
        internal static event Action<Database> DefaultDrawingBuilding;

        public TransactionManager TransactionManager { get; private set; }

        public ObjectId LayerTableId { get { return new ObjectId(this, LayerTableHandle); } }

        public ObjectId TableStyleDictionaryId { get { return new ObjectId(this, TableStyleDictionaryHandle); } }

        /// <summary>The stand-in draws in model space only.</summary>
        public ObjectId CurrentSpaceId { get { return SymbolUtilityServices.GetBlockModelSpaceId(this); } }

        /// <summary>The file the drawing was read from or last saved to; empty for a new drawing.</summary>
        public string Filename { get; private set; } = "";

        /// <summary>The current layer new entities go on (layer 0 of a new drawing).</summary>
        public ObjectId Clayer
        {
            get { return clayer == 0 ? ((LayerTable)Lookup(LayerTableHandle))["0"] : new ObjectId(this, clayer); }
            set { clayer = value.Value; }
        }

        private long clayer;

        /// <summary>The drawing's COM automation object (Autodesk.AutoCAD.Interop.Common.QuadatorDatabase).</summary>
        public object QuadatorDatabase { get { return new Interop.Common.QuadatorDatabase(this); } }

        public ObjectId BlockTableId { get { return new ObjectId(this, BlockTableHandle); } }

        public ObjectId RegAppTableId { get { return new ObjectId(this, RegAppTableHandle); } }

        public ObjectId NamedObjectsDictionaryId { get { return new ObjectId(this, NamedObjectsHandle); } }

        public ObjectId GetObjectId(bool createIfNotFound, Handle objHandle, int identifier)
        {
            return objects.ContainsKey(objHandle.Value) ? new ObjectId(this, objHandle.Value) : ObjectId.Null;
        }

        internal DBObject Lookup(long handle)
        {
            DBObject obj;
            return objects.TryGetValue(handle, out obj) ? obj : null;
        }

        internal IEnumerable<DBObject> Objects { get { return objects.Values; } }

        internal ObjectId AddObject(DBObject obj)
        {
            long handle = nextHandle++;
            obj.Attach(this, handle);
            objects[handle] = obj;
            TransactionManager.Added(handle);
            return obj.ObjectId;
        }

        internal void Replace(long handle, DBObject obj) { objects[handle] = obj; }

        /// <summary>Copies the entities into the owner block of another database; layers they are on
        /// that the other database lacks are added to it.</summary>
        public void WblockCloneObjects(ObjectIdCollection identifiers, ObjectId id, IdMapping mapping, DuplicateRecordCloning cloning, bool deferTranslation)
        {
            Database target = id.Database;
            BlockTableRecord owner = (BlockTableRecord)target.Lookup(id.Value);
            LayerTable layers = (LayerTable)target.Lookup(LayerTableHandle);
            foreach (ObjectId source in identifiers)
            {
                Entity entity = (Entity)target.Copy(Lookup(source.Value));
                if (!layers.Has(entity.Layer))
                    layers.Add(new LayerTableRecord { Name = entity.Layer });
                owner.AppendEntity(entity);
            }
        }

        internal void Remove(long handle) { objects.Remove(handle); }

        /// <summary>The stand-in does not track references between objects, so every id handed in stays.</summary>
        public void Purge(ObjectIdCollection ids) { }

        public void ReclaimMemoryFromErasedObjects(ObjectIdCollection ids)
        {
            foreach (ObjectId id in ids)
            {
                DBObject obj = Lookup(id.Value);
                if (obj != null && obj.IsErased)
                    objects.Remove(id.Value);
            }
        }

        /// <summary>Opens a drawing file and keeps it open, shared as shareMode allows, until Dispose.</summary>
        public void ReadDwgFile(string fileName, FileShare shareMode, bool allowCPConversion, string password)
        {
            if (!File.Exists(fileName))
                throw new Exception(ErrorStatus.FileNotFound);
            try
            {
                file = new FileStream(fileName, FileMode.Open, FileAccess.ReadWrite, shareMode);
            }
            catch (IOException)
            {
                throw new Exception(ErrorStatus.FileSharingViolation);
            }
            Filename = Path.GetFullPath(fileName);
            object[] content = (object[])Formatter().Deserialize(file);
            nextHandle = (long)content[0];
            objects = (Dictionary<long, DBObject>)content[1];
        }

        /// <summary>Writes the drawing back to the file it was read from.</summary>
        public void Save()
        {
            if (file == null)
                throw new Exception(ErrorStatus.NotApplicable);
            file.SetLength(0);
            Write(file);
            file.Flush();
        }

        public void SaveAs(string fileName, DwgVersion version)
        {
            if (file != null && Path.GetFullPath(fileName) == file.Name)
            {
                Save();
                return;
            }
            using (FileStream stream = File.Create(fileName))
                Write(stream);
            Filename = Path.GetFullPath(fileName);
        }

        /// <summary>Erased objects are not written, as in a saved drawing.</summary>
        private void Write(Stream stream)
        {
            Dictionary<long, DBObject> kept = objects.Where(o => !o.Value.IsErased).ToDictionary(o => o.Key, o => o.Value);
            Formatter().Serialize(stream, new object[] { nextHandle, kept });
        }

        private BinaryFormatter Formatter()
        {
            return new BinaryFormatter(null, new StreamingContext(StreamingContextStates.All, this));
        }

        /// <summary>A deep copy of a resident object, kept by a transaction to undo its changes.</summary>
        internal DBObject Copy(DBObject obj)
        {
            using (MemoryStream stream = new MemoryStream())
            {
                Formatter().Serialize(stream, obj);
                stream.Position = 0;
                return (DBObject)Formatter().Deserialize(stream);
            }
        }

        public void Dispose()
        {
            if (file != null)
                file.Dispose();
            file = null;
        }
    }

    /// <summary>The services of the program hosting the drawing engine.</summary>
    public abstract class HostApplicationServices : Runtime.DisposableWrapper
    {
        /// <summary>The program's name ("acad" for the full program, "acadlt" for the light one).</summary>
        public virtual string Program { get { return "acad"; } }

        public static HostApplicationServices Current { get; internal set; }

        public static Database WorkingDatabase { get; set; }

        /// <summary>The machine registry key under which the host program keeps its settings.</summary>
        public virtual string RegistryProductRootKey { get { return @"SOFTWARE\Quadator\CadHost"; } }

        public abstract string FindFile(string fileName, Database database, FindFileHint hint);
    }

    internal sealed class CadHostServices : HostApplicationServices
    {
        /// <summary>A file that exists, by its path (a relative one from the current folder), else in the folders the host
        /// searches: the drawing's folder and the support folder beside the host; FileNotFound where none holds it.</summary>
        public override string FindFile(string fileName, Database database, FindFileHint hint)
        {
            string[] folders = { Environment.CurrentDirectory, database == null || database.Filename == "" ? null : Path.GetDirectoryName(database.Filename),
                Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "support") };
            return folders.Where(f => f != null).Select(f => Path.GetFullPath(Path.Combine(f, fileName))).FirstOrDefault(File.Exists)
                ?? throw new Exception(ErrorStatus.FileNotFound);
        }
    }

    public sealed class SystemVariable
    {
        internal SystemVariable(object value) { Value = value; }

        public object Value { get; private set; }
    }

    public sealed partial class SystemVariableCollection
    {
        // The system variables the plug-ins read, with the stand-in's values: help opens in the
        // local browser path, not online, and not through the shell's file association.
        private readonly Dictionary<string, SystemVariable> variables = new Dictionary<string, SystemVariable>(StringComparer.OrdinalIgnoreCase)
        {
            { "WBDEFAULTBROWSER", new SystemVariable((short)0) },
            { "WBHELPONLINE", new SystemVariable((short)0) },
            { "FILEDIA", new SystemVariable((short)1) },
            { "CPROFILE", new SystemVariable("<<Unnamed Profile>>") },
            { "MENUNAME", new SystemVariable(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "support", "quadator")) },
            { "WSCURRENT", new SystemVariable("Drafting") },
            { "MAPDMNODETYPE", new SystemVariable("") },
        };

        public SystemVariable this[string name] { get { return variables[name]; } }

        internal void Set(string name, object value) { variables[name] = new SystemVariable(value); }
    }
}
