// Stand-in for the CAD program's database objects (Autodesk.AutoCAD.DatabaseServices.DBObject and
// Entity), their extended data (ResultBuffer, TypedValue) and subentity paths.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.Serialization;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum DxfCode
    {
        BinaryChunk = 310,
        ExtendedDataAsciiString = 1000,
        ExtendedDataRegAppName = 1001,
    }

    [Serializable]
    public struct TypedValue
    {
        public TypedValue(int typeCode, object value) { TypeCode = (short)typeCode; Value = value; }

        public short TypeCode { get; private set; }
        public object Value { get; private set; }
    }

    [Serializable]
    public class ResultBuffer : IEnumerable, IDisposable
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
    public abstract class DBObject : IDisposable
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

        public Handle Handle { get { return new Handle(handle); } }

        public bool IsErased { get { return erased; } }

        public virtual void Erase(bool erasing) { erased = erasing; }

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

        public void Dispose() { }
    }

    [Serializable]
    public abstract class Entity : DBObject
    {
        public Color Color { get; set; }

        public virtual void TransformBy(Matrix3d transform) { }

        /// <summary>The console host has no screen: highlighting is reported on its output.</summary>
        public void Highlight() { CadHost.Host.Show("Highlighted " + Handle); }

        public void Highlight(FullSubentityPath subId, bool highlightAll)
        {
            ObjectId[] ids = subId.GetObjectIds();
            CadHost.Host.Show("Highlighted " + ids[ids.Length - 1].Handle);
        }
    }

    public struct SubentityId { }

    /// <summary>Containers outermost first, then the entity itself.</summary>
    public struct FullSubentityPath
    {
        private readonly ObjectId[] ids;

        public FullSubentityPath(ObjectId[] objectIds, SubentityId subentId) { ids = objectIds; }

        public ObjectId[] GetObjectIds() { return ids; }
    }
}
