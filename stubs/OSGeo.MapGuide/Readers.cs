// Stand-in for the map server platform API: the feature service's readers and transactions. These bases are abstract in the platform;
// the map add-on's wrappers (Autodesk.Gis.Map.Platform) derive from them and do the work.
using System;
using System.Collections;
using System.Collections.Generic;

namespace OSGeo.MapGuide
{
    public abstract class MgSqlDataReader : MgSerializable
    {
        protected MgSqlDataReader(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        protected MgSqlDataReader() { }

        public abstract bool ReadNext();
        public abstract int GetPropertyCount();
        public abstract string GetPropertyName(int index);
        public abstract int GetPropertyIndex(string propertyName);
        public abstract int GetPropertyType(string propertyName);
        public abstract int GetPropertyType(int index);
        public abstract bool IsNull(string propertyName);
        public abstract bool GetBoolean(string propertyName);
        public abstract byte GetByte(string propertyName);
        public abstract MgDateTime GetDateTime(string propertyName);
        public abstract float GetSingle(string propertyName);
        public abstract double GetDouble(string propertyName);
        public abstract short GetInt16(string propertyName);
        public abstract int GetInt32(string propertyName);
        public abstract long GetInt64(string propertyName);
        public abstract string GetString(string propertyName);
        public abstract MgByteReader GetBLOB(string propertyName);
        public abstract MgByteReader GetCLOB(string propertyName);
        public abstract MgByteReader GetGeometry(string propertyName);
        public abstract MgRaster GetRaster(string propertyName);
        public abstract bool IsNull(int index);
        public abstract bool GetBoolean(int index);
        public abstract byte GetByte(int index);
        public abstract MgDateTime GetDateTime(int index);
        public abstract float GetSingle(int index);
        public abstract double GetDouble(int index);
        public abstract short GetInt16(int index);
        public abstract int GetInt32(int index);
        public abstract long GetInt64(int index);
        public abstract string GetString(int index);
        public abstract MgByteReader GetBLOB(int index);
        public abstract MgByteReader GetCLOB(int index);
        public abstract MgByteReader GetGeometry(int index);
        public abstract MgRaster GetRaster(int index);
        public abstract void Close();
        public abstract MgByteReader ToXml();
    }

    public abstract class MgTransaction : MgSerializable
    {
        protected MgTransaction(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        protected MgTransaction() { }

        public abstract void Commit();
        public abstract void Rollback();
        public abstract MgResourceIdentifier GetFeatureSource();
    }

}
