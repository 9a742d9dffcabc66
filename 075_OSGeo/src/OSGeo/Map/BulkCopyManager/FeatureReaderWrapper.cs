using System;
using System.Collections.Generic;
using System.Text;

namespace OSGeo.Map.BulkCopyManager
{
    /// <summary>
    /// Adapts a MapGuide feature reader to the FDO reader interface. Scalar reads are forwarded;
    /// raster, LOB and object-property reads return null.
    /// </summary>
    public class FeatureReaderWrapper : OSGeo.FDO.Commands.Feature.IFeatureReader
    {
        private OSGeo.MapGuide.MgFeatureReader mFeatureReader;
        /// <summary>
        /// Cache owned by this wrapper and passed on each call to
        /// SchemaUtils.GetFdoClassDefinition.
        /// </summary>
        private List<OSGeo.FDO.Schema.ClassDefinition> mClassDefinitions = new List<OSGeo.FDO.Schema.ClassDefinition>();

        public FeatureReaderWrapper(OSGeo.MapGuide.MgFeatureReader featureReader)
        {
            mFeatureReader = featureReader;
        }

        /// <summary>
        /// Returns the class definition of the current read position
        /// </summary>
        /// <returns></returns>
        public OSGeo.FDO.Schema.ClassDefinition GetClassDefinition()
        {
            // Converted again on every call from the class at the current read position.
            OSGeo.MapGuide.MgClassDefinition classDef = mFeatureReader.GetClassDefinition();
            OSGeo.FDO.Schema.ClassDefinition fdoClassDef = SchemaUtils.GetFdoClassDefinition(classDef, mClassDefinitions);
            return fdoClassDef;
        }

        /// <summary>
        /// Returns the name of the property at the ordinal index given
        /// </summary>
        /// <param name="index"></param>
        /// <returns></returns>
        public string GetPropertyName(int index)
        {
            return mFeatureReader.GetPropertyName(index);
        }

        /// <summary>
        /// Returns the ordinal position of the property with the given name in the result set
        /// </summary>
        /// <param name="name"></param>
        /// <returns></returns>
        public int GetPropertyIndex(string name)
        {
            return mFeatureReader.GetPropertyIndex(name);
        }

        #region Reader property accessors by name
        public bool GetBoolean(string name)
        {
            return mFeatureReader.GetBoolean(name);
        }

        public byte GetByte(string name)
        {
            return mFeatureReader.GetByte(name);
        }

        public DateTime GetDateTime(string name)
        {
            // Maps date-only, time-only or combined values; the sub-second part is not carried
            // over. Example: time-only 14:05:30 gives 0001-01-01 14:05:30. A value with neither
            // part gives DateTime.MinValue.
            OSGeo.MapGuide.MgDateTime dt = mFeatureReader.GetDateTime(name);
            if (dt.IsDateTime())
                return new DateTime(dt.Year, dt.Month, dt.Day, dt.Hour, dt.Minute, dt.Second);
            else if (dt.IsDate())
                return new DateTime(dt.Year, dt.Month, dt.Day);
            else if (dt.IsTime())
                return new DateTime(1, 1, 1, dt.Hour, dt.Minute, dt.Second);
            else
                return new DateTime();
        }

        public double GetDouble(string name)
        {
            return mFeatureReader.GetDouble(name);
        }

        public short GetInt16(string name)
        {
            return mFeatureReader.GetInt16(name);
        }

        public int GetInt32(string name)
        {
            return mFeatureReader.GetInt32(name);
        }

        public long GetInt64(string name)
        {
            return mFeatureReader.GetInt64(name);
        }

        public float GetSingle(string name)
        {
            return mFeatureReader.GetSingle(name);
        }

        public string GetString(string name)
        {
            return mFeatureReader.GetString(name);
        }

        public bool IsNull(string name)
        {
            return mFeatureReader.IsNull(name);
        }

        public byte[] GetGeometry(string name)
        {
            // Copies the whole geometry stream into one array sized by its reported length.
            OSGeo.MapGuide.MgByteReader reader = mFeatureReader.GetGeometry(name);
            long length = reader.GetLength();
            byte[] buffer = new byte[length];
            reader.Read(buffer, (int)length);
            return buffer;
        }

        public OSGeo.FDO.Raster.IRaster GetRaster(string name)
        {
            // Raster properties are not supported; callers get null.
            return null;
        }
        #endregion

        #region Read accessors by ordinal position
        public bool GetBoolean(int index)
        {
            return mFeatureReader.GetBoolean(index);
        }

        public byte GetByte(int index)
        {
            return mFeatureReader.GetByte(index);
        }

        public DateTime GetDateTime(int index)
        {
            // Same mapping as the by-name overload; keep both alike.
            OSGeo.MapGuide.MgDateTime dt = mFeatureReader.GetDateTime(index);
            if (dt.IsDateTime())
                return new DateTime(dt.Year, dt.Month, dt.Day, dt.Hour, dt.Minute, dt.Second);
            else if (dt.IsDate())
                return new DateTime(dt.Year, dt.Month, dt.Day);
            else if (dt.IsTime())
                return new DateTime(1, 1, 1, dt.Hour, dt.Minute, dt.Second);
            else
                return new DateTime();
        }

        public double GetDouble(int index)
        {
            return mFeatureReader.GetDouble(index);
        }

        public short GetInt16(int index)
        {
            return mFeatureReader.GetInt16(index);
        }

        public int GetInt32(int index)
        {
            return mFeatureReader.GetInt32(index);
        }

        public long GetInt64(int index)
        {
            return mFeatureReader.GetInt64(index);
        }

        public float GetSingle(int index)
        {
            return mFeatureReader.GetSingle(index);
        }

        public string GetString(int index)
        {
            return mFeatureReader.GetString(index);
        }

        public bool IsNull(int index)
        {
            return mFeatureReader.IsNull(index);
        }

        public byte[] GetGeometry(int index)
        {
            // Same copy as the by-name overload.
            OSGeo.MapGuide.MgByteReader reader = mFeatureReader.GetGeometry(index);
            long length = reader.GetLength();
            byte[] buffer = new byte[length];
            reader.Read(buffer, (int)length);
            return buffer;
        }

        public OSGeo.FDO.Raster.IRaster GetRaster(int index)
        {
            return null;
        }
        #endregion

        #region Miscellanious reader methods
        /// <summary>
        /// Move to the next item in the result set
        /// </summary>
        /// <returns></returns>
        public bool ReadNext()
        {
            return mFeatureReader.ReadNext();
        }

        /// <summary>
        /// Closes the reader. This should always be called once you are finished using the reader
        /// object. Otherwise the underlying server-side resources will not get to be freed until your
        /// application finishes.
        /// </summary>
        public void Close()
        {
            // Frees the wrapped reader's resources; further reads go to a closed reader.
            mFeatureReader.Close();
        }

        /// <summary>
        /// Always returns 0, as classes do not support object properties
        /// </summary>
        /// <returns></returns>
        public int GetDepth()
        {
            // No nested object properties, so depth is always 0.
            return 0;
        }

        /// <summary>
        /// Always returns null, as classes do not support object properties
        /// </summary>
        /// <param name="name"></param>
        /// <returns></returns>
        public OSGeo.FDO.Commands.Feature.IFeatureReader GetFeatureObject(string name)
        {
            return null;
        }

        /// <summary>
        /// Always returns null, as classes do not support LOB properties
        /// </summary>
        /// <param name="name"></param>
        /// <returns></returns>
        public OSGeo.FDO.Expression.LOBValue GetLOB(string name)
        {
            return null;
        }

        /// <summary>
        /// Always returns null, as classes do not support LOB properties
        /// </summary>
        /// <param name="name"></param>
        /// <returns></returns>
        public OSGeo.FDO.Common.IStreamReader GetLOBStreamReader(string name)
        {
            return null;
        }

        /// <summary>
        /// Always returns null, as classes do not support object properties
        /// </summary>
        /// <param name="index"></param>
        /// <returns></returns>
        public OSGeo.FDO.Commands.Feature.IFeatureReader GetFeatureObject(int index)
        {
            return null;
        }

        /// <summary>
        /// Always returns null, as classes do not support LOB properties
        /// </summary>
        /// <param name="index"></param>
        /// <returns></returns>
        public OSGeo.FDO.Expression.LOBValue GetLOB(int index)
        {
            return null;
        }

        /// <summary>
        /// Always returns null, as classes do not support LOB properties
        /// </summary>
        /// <param name="index"></param>
        /// <returns></returns>
        public OSGeo.FDO.Common.IStreamReader GetLOBStreamReader(int index)
        {
            return null;
        }

        /// <summary>
        /// Frees this object
        /// </summary>
        public void Dispose()
        {
            // Disposes the reader given to the constructor, so the caller must not use it
            // afterwards.
            mFeatureReader.Dispose();
        }
        #endregion
    }
}
