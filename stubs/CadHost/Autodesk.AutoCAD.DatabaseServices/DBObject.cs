// Stand-in for the CAD program's database objects (Autodesk.AutoCAD.DatabaseServices.DBObject and
// Entity), their extended data (ResultBuffer, TypedValue) and subentity paths.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.Serialization;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.Runtime;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum DxfCode
    {
        Operator = -4,
        Start = 0,
        Text = 1,
        Bool = 290,
        BinaryChunk = 310,
        SoftPointerId = 330,
        ExtendedDataAsciiString = 1000,
        ExtendedDataRegAppName = 1001,
        ExtendedDataInteger16 = 1070,
        ExtendedDataInteger32 = 1071,
    }

    [Serializable]
    public struct TypedValue
    {
        public TypedValue(int typeCode, object value) { TypeCode = (short)typeCode; Value = value; }

        public short TypeCode { get; private set; }
        public object Value { get; private set; }
    }

    [Serializable]
    public partial class ResultBuffer : IEnumerable, IDisposable
    {
        private readonly List<TypedValue> values = new List<TypedValue>();

        public ResultBuffer() { }

        public ResultBuffer(params TypedValue[] values) { this.values.AddRange(values); }

        public void Add(TypedValue value) { values.Add(value); }

        public TypedValue[] AsArray() { return values.ToArray(); }

        public IEnumerator GetEnumerator() { return values.GetEnumerator(); }

        public void Dispose() { }
    }

    [Serializable]
    public abstract partial class DBObject : Drawable
    {
        [NonSerialized]
        private Database database;
        private long handle;
        private bool erased;
        // Extended data of all applications, each group led by its 1001 application name.
        private List<TypedValue> xdata = new List<TypedValue>();

        internal void Attach(Database database, long handle)
        {
            this.database = database;
            this.handle = handle;
        }

        [OnDeserialized]
        private void Restore(StreamingContext context)
        {
            if (handle != 0)
                database = context.Context as Database;
        }

        public Database Database { get { return database; } }

        public ObjectId ObjectId { get { return database == null ? ObjectId.Null : new ObjectId(database, handle); } }

        public ObjectId Id { get { return ObjectId; } }

        public Drawable Drawable { get { return this; } }

        public Handle Handle { get { return new Handle(handle); } }

        public bool IsErased { get { return erased; } }

        public virtual void Erase(bool erasing) { erased = erasing; OnErased(erasing); }

        public void Erase() { Erase(true); }

        /// <summary>Reopens the object for write in the top transaction, which keeps its state to undo.</summary>
        public void UpgradeOpen()
        {
            if (database != null && database.TransactionManager.TopTransaction != null)
                database.TransactionManager.TopTransaction.GetObject(ObjectId, OpenMode.ForWrite, true);
        }

        /// <summary>The entity name drawing files and selection filters use: a class's DxfName
        /// constant when it has one, else its name in capitals.</summary>
        internal static string DxfNameOf(Type type)
        {
            System.Reflection.FieldInfo field = type.GetField("DxfName", System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Public);
            return field != null ? (string)field.GetValue(null) : type.Name.ToUpperInvariant();
        }

        /// <summary>Setting replaces the data of each application named in the buffer; an
        /// application name with no values after it removes that application's data.</summary>
        public ResultBuffer XData
        {
            get { return xdata.Count == 0 ? null : new ResultBuffer(xdata.ToArray()); }
            set
            {
                TypedValue[] values = value.AsArray();
                int start = 0;
                while (start < values.Length)
                {
                    if (values[start].TypeCode != (int)DxfCode.ExtendedDataRegAppName)
                        throw new Exception(ErrorStatus.BadXData);
                    string application = (string)values[start].Value;
                    if (database != null && !((SymbolTable)database.Lookup(Database.RegAppTableHandle)).Has(application))
                        throw new Exception(ErrorStatus.RegappIdNotFound);
                    int end = start + 1;
                    while (end < values.Length && values[end].TypeCode != (int)DxfCode.ExtendedDataRegAppName)
                        end++;
                    int oldStart, oldEnd;
                    if (FindXData(application, out oldStart, out oldEnd))
                        xdata.RemoveRange(oldStart, oldEnd - oldStart);
                    if (end > start + 1)
                        xdata.AddRange(new ArraySegment<TypedValue>(values, start, end - start));
                    start = end;
                }
            }
        }

        public ResultBuffer GetXDataForApplication(string applicationName)
        {
            int start, end;
            if (!FindXData(applicationName, out start, out end))
                return null;
            return new ResultBuffer(xdata.GetRange(start, end - start).ToArray());
        }

        private bool FindXData(string application, out int start, out int end)
        {
            start = xdata.FindIndex(v => v.TypeCode == (int)DxfCode.ExtendedDataRegAppName
                && string.Equals((string)v.Value, application, StringComparison.OrdinalIgnoreCase));
            end = start + 1;
            while (start >= 0 && end < xdata.Count && xdata[end].TypeCode != (int)DxfCode.ExtendedDataRegAppName)
                end++;
            return start >= 0;
        }

    }

    public enum LineWeight { ByLayer = -1, LineWeight000 = 0, LineWeight035 = 35 }

    /// <summary>A vertex of a polyline, polygon mesh or face mesh.</summary>
    [Serializable]
    public abstract class Vertex : Entity
    {
    }

    [Serializable]
    public abstract partial class Entity : DBObject
    {
        /// <summary>Opens the entity for read only; the stand-in does not track open modes.</summary>
        public void DowngradeOpen() { }

        private string layer = "0";

        /// <summary>A new entity takes the working drawing's current layer, as in the CAD program.</summary>
        protected Entity()
        {
            Database working = HostApplicationServices.WorkingDatabase;
            LayerTable layers = working == null ? null : working.Lookup(Database.LayerTableHandle) as LayerTable;
            SymbolTableRecord current = layers == null || !layers.Has("0") ? null : working.Lookup(working.Clayer.Value) as SymbolTableRecord;
            if (current != null)
                layer = current.Name;
        }

        public Color Color { get; set; }

        /// <summary>The colour's index (256 by layer, 0 by block).</summary>
        public int ColorIndex { get; set; } = 256;

        public LineWeight LineWeight { get; set; } = LineWeight.ByLayer;

        public string Layer
        {
            get { return layer; }
            set
            {
                if (Database != null && !((SymbolTable)Database.Lookup(Database.LayerTableHandle)).Has(value))
                    throw new Exception(ErrorStatus.KeyNotFound);
                layer = value;
            }
        }

        /// <summary>Puts the entity on the current layer of the working drawing (or of the given one).</summary>
        public void SetDatabaseDefaults() { SetDatabaseDefaults(Database ?? HostApplicationServices.WorkingDatabase); }

        public void SetDatabaseDefaults(Database database)
        {
            if (database != null)
                layer = ((SymbolTableRecord)database.Lookup(database.Clayer.Value)).Name;
        }

        /// <summary>The points where this entity and another cross, in plan; the entities that
        /// support it (the civil add-on's among them) override it.</summary>
        public virtual void IntersectWith(Entity entityPointer, Intersect intersectType, Plane projectionPlane, Point3dCollection points, IntPtr thisGraphicSystemMarker, IntPtr otherGraphicSystemMarker)
        {
            throw new Exception(ErrorStatus.NotApplicable);
        }

        /// <summary>Joins another entity to this one, end to end; the stand-in joins curves only.</summary>
        public virtual void JoinEntity(Entity secondaryEntity) { throw new Exception(ErrorStatus.NotApplicable); }

        public virtual void TransformBy(Matrix3d transform) { }

        /// <summary>The console host has no screen: highlighting is reported on its output.</summary>
        public void Highlight() { CadHost.Host.Show("Highlighted " + Handle); }

        public void Highlight(FullSubentityPath subId, bool highlightAll)
        {
            ObjectId[] ids = subId.GetObjectIds();
            CadHost.Host.Show("Highlighted " + ids[ids.Length - 1].Handle);
        }
    }

    public enum Intersect { OnBothOperands = 0, ExtendBoth = 3 }

    public partial struct SubentityId { }

    /// <summary>Containers outermost first, then the entity itself.</summary>
    public partial struct FullSubentityPath
    {
        private readonly ObjectId[] ids;

        public FullSubentityPath(ObjectId[] objectIds, SubentityId subentId) { ids = objectIds; }

        public ObjectId[] GetObjectIds() { return ids; }
    }
}
