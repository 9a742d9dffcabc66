// Stand-in for the CAD program's dictionaries and Xrecords (Autodesk.AutoCAD.DatabaseServices
// DBDictionary, Xrecord), the named-object dictionary among them.
using System;
using System.Collections;
using System.Collections.Generic;
using Autodesk.AutoCAD.Runtime;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial struct DBDictionaryEntry
    {
        internal DBDictionaryEntry(string key, ObjectId value) : this() { Key = key; Value = value; }

        public string Key { get; private set; }
        public ObjectId Value { get; private set; }
    }

    /// <summary>Keys are compared without regard to case and enumerate in sorted order. The
    /// dictionary owns its entries: erasing it erases them.</summary>
    [Serializable]
    public sealed class DBDictionary : DBObject, IEnumerable
    {
        private readonly SortedDictionary<string, long> entries = new SortedDictionary<string, long>(StringComparer.OrdinalIgnoreCase);

        public bool Contains(string entryName) { return entries.ContainsKey(entryName); }

        public ObjectId GetAt(string entryName)
        {
            long handle;
            if (!entries.TryGetValue(entryName, out handle))
                throw new Exception(ErrorStatus.KeyNotFound);
            return new ObjectId(Database, handle);
        }

        public ObjectId SetAt(string searchKey, DBObject newValue)
        {
            ObjectId id = newValue.Database == null ? Database.AddObject(newValue) : newValue.ObjectId;
            entries[searchKey] = id.Value;
            return id;
        }

        public ObjectId Remove(string key)
        {
            ObjectId id = GetAt(key);
            entries.Remove(key);
            return id;
        }

        public override void Erase(bool erasing)
        {
            base.Erase(erasing);
            foreach (long handle in entries.Values)
            {
                DBObject entry = Database.Lookup(handle);
                if (entry != null)
                    entry.Erase(erasing);
            }
        }

        public IEnumerator GetEnumerator()
        {
            foreach (KeyValuePair<string, long> entry in entries)
                yield return new DBDictionaryEntry(entry.Key, new ObjectId(Database, entry.Value));
        }
    }

    [Serializable]
    public sealed class Xrecord : DBObject
    {
        private ResultBuffer data = new ResultBuffer();

        public ResultBuffer Data
        {
            get { return new ResultBuffer(data.AsArray()); }
            set { data = new ResultBuffer(value.AsArray()); }
        }
    }
}
