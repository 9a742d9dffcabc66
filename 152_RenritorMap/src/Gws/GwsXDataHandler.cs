using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Renritor.Data;
using Renritor.Data.Provider;
using Renritor.Map;

namespace Renritor.Map.Gws
{
    /// <summary>
    /// Provides an object-oriented way to access TB2008 extended data of TB2008 entities.
    /// </summary>
    public partial class GwsXDataHandler
    {
		/// <summary>
		/// long.MinValue marks a value that was never set.
		/// </summary>
		internal const long UnsetLong = -9223372036854775808L;
		/// <summary>
		/// int.MinValue marks an invalid ring number or hole count; a valid line string uses -1 and
		/// polygon rings use 0 or more.
		/// </summary>
		private const int InvalidRingNumber = -2147483648;
		private const long InvalidParentOjectId = -9223372036854775808L;
        /// <summary>
        /// minimum length of xdata
        /// </summary>
        public const int XDataMinLength = 8;
        /// <summary>
        /// array index of app name field in xdata
        /// </summary>
        public const int XDataAppNameIndex = 0;
        /// <summary>
        /// array index of fid field in xdata
        /// </summary>
        public const int XDataFidIndex = 1;
        /// <summary>
        /// array index of feature class field in xdata
        /// </summary>
        public const int XDataFeatureClassIndex = 2;
        /// <summary>
        /// array index of feature class type field in xdata
        /// </summary>
        public const int XDataFeatureClassTypeIndex = 3;
        /// <summary>
        /// array index of HasElevation field in xdata
        /// </summary>
        public const int XDataFeatureClassHasElevationIndex = 4;
        /// <summary>
        /// array index of IdentifierDatabaseType field in xdata
        /// </summary>
        public const int XDataIdentifierDatabaseTypeIndex = 5;
        /// <summary>
        /// array index of IdentifierConnectionString field in xdata
        /// </summary>
        public const int XDataIdentifierConnectionStringIndex = 6;
        /// <summary>
        /// array index of MapLayerName field in xdata
        /// </summary>
        public const int XDataMapLayerNameIndex = 7;
        /// <summary>
        /// array index of RingNumber in xdata
        /// </summary>
        public const int XDataRingNumberIndex = 8;
        /// <summary>
        /// array index of OuterRingId in xdata
        /// </summary>
        public const int XDataOuterRingIdIndex = 9;
        /// <summary>
        /// array index of NumberOfHoles in xdata
        /// </summary>
        public const int XDataNumberOfHolesIndex = 10;
        /// <summary>
        /// array anchor of BaseHoleObjectIds in xdata
        /// </summary>
        public const int XDataBaseHoleIndex = 11;

        /// <summary>
        /// Creates a GwsXExtendedData object from a given Entity object.
        /// </summary>
        /// <param name="entity">entity to retrieve xdata from</param>
        /// <exception cref="System.ArgumentNullException">if entity is null</exception>
        internal GwsXDataHandler(Entity entity)
        {
            if (null == entity)
            {
                throw new ArgumentNullException("entity");
            }

            // Init has to run before InitFromEntity, which only overwrites the fields it manages
            // to parse.
            Init();
            m_referencedEntity = entity;
            InitFromEntity(entity);
        }

        private void Init()
        {
            m_featureClass = null;
            m_appName = null;
            m_parentObjectId = InvalidParentOjectId;
            m_objectId = InvalidParentOjectId;
            m_fid = InvalidParentOjectId;
            m_isPolygon = false;
            m_isValid = false;
            m_hasExtendedData = false;
            m_ringNumber = InvalidRingNumber;
            m_holesCount = InvalidRingNumber;
            m_holeObjectIds = new List<long>();
            m_referencedEntity = null;
            m_outerRingId = InvalidParentOjectId;
            m_extendedDataState = ExtendedDataState.Unchanged;
            m_holesState = ExtendedDataState.Unchanged;
            m_currentNumberOfHoles = InvalidRingNumber;
            m_currentBaseHoleIndex = InvalidRingNumber;
            m_newHoleIds = new List<long>();
            // This overrides the sentinel set a few lines above, so ObjectId reads 0 until an
            // entity is parsed.
            m_objectId = 0;
        }

        private void InitFromEntity(Entity entity)
        {
            ResultBuffer resultBuffer = null;
            TypedValue[] xdata = null;
            Type entityType;

            if (null == entity)
            {
                throw new ArgumentNullException("entity");
            }

            resultBuffer = entity.XData;

            if (null != resultBuffer)
            {
                xdata = resultBuffer.AsArray();
                resultBuffer.Dispose();

                // Buffers shorter than XDataMinLength are ignored and leave the object invalid
                // with a null AppName.
                if (xdata.Length >= XDataMinLength)
                {
                    long fid, parentId, holeId;
                    Handle objectHandle;
                    ObjectId objectId;
                    TypedValue value = xdata[XDataAppNameIndex];

                    // The first entry has to be the registered application name, or the buffer is
                    // treated as foreign.
                    if (value.TypeCode == (int)DxfCode.ExtendedDataRegAppName)
                    {
                        m_appName = (string)value.Value;

                        if (!String.IsNullOrEmpty(m_appName) &&
                            m_appName == "TB2008")
                        {
                            try
                            {
                                m_featureClass = (string)xdata[XDataFeatureClassIndex].Value;
                                m_featureClassType = (string)xdata[XDataFeatureClassTypeIndex].Value;
                                // HasElevation is stored as a 16-bit integer; any value other than
                                // zero means true.
                                m_hasElevation = ((short)xdata[XDataFeatureClassHasElevationIndex].Value) != 0;

                                string databaseType = (string)xdata[XDataIdentifierDatabaseTypeIndex].Value;
                                // The connection identifier is created from the stored database
                                // type before its connection string is assigned.
                                m_identifier = ConnectionIdentifier.Create(databaseType);
                                m_identifier.SafeConnectionString = (string)xdata[XDataIdentifierConnectionStringIndex].Value;

                                // not localizable: format & Renritor enterptise internal only
                                m_mapLayerName = (string)xdata[XDataMapLayerNameIndex].Value;

                                // craft fid, evaluate return value at once
                                if (Int64.TryParse((string)xdata[XDataFidIndex].Value, out fid))
                                {
                                    m_fid = fid;
                                    objectId = entity.ObjectId;
                                    objectHandle = objectId.Handle;
                                    m_objectId = objectHandle.Value;
                                    entityType = entity.GetType();

                                    // this guy continues with special handling for polylines only
                                    if (typeof(Polyline) == entityType || typeof(Polyline3d) == entityType)
                                    {
                                        // Ring data exists only when the buffer holds more than
                                        // the eight head fields.
                                        m_hasExtendedData = (xdata.Length > XDataRingNumberIndex);

                                        if (m_hasExtendedData)
                                        {
                                            // A ring number of -1 marks a line string, 0 an outer
                                            // ring, and a positive value a hole.
                                            m_ringNumber = (int)xdata[XDataRingNumberIndex].Value;
                                            m_isPolygon = (m_ringNumber >= 0);

                                            if (m_isPolygon)
                                            {
                                                // craft outer ring ID, evaluate return value at once
                                                if (Int64.TryParse((string)xdata[XDataOuterRingIdIndex].Value, out parentId))
                                                {
                                                    m_parentObjectId = parentId;
                                                    m_isPolygon = true;

                                                    // Only the outer ring (ring 0) carries a hole count;
                                                    // holes get 0.
                                                    m_holesCount = (m_ringNumber == 0) ? (int)xdata[XDataNumberOfHolesIndex].Value : 0;

                                                    if (m_holesCount > 0)
                                                    {
                                                        // Hole ids start at XDataBaseHoleIndex, so with 2
                                                        // holes they are read from entries 11 and 12.
                                                        for (int i = 0; i < m_holesCount; ++i)
                                                        {
                                                            // craft hole ID, evaluate return value at once
                                                            if (Int64.TryParse((string)xdata[i + XDataBaseHoleIndex].Value, out holeId))
                                                            {
                                                                HoleObjectIds.Add(holeId);
                                                            }
                                                            else
                                                            {
                                                                // One unparsable hole id makes the whole handler
                                                                // invalid, and any ids read so far stay in
                                                                // HoleObjectIds.
                                                                m_isValid = false;
                                                                return;
                                                            }
                                                        }
                                                    }
                                                }
                                                else
                                                {
                                                    m_isValid = false;
                                                    return;
                                                }
                                            }

                                            m_isValid = true;
                                        }
                                    }
                                    else if (typeof(BlockReference) == entityType ||
                                             typeof(MText) == entityType)
                                    {
                                        // Blocks and multiline text are valid as long as their
                                        // handle is non-zero; they carry no ring data.
                                        m_isValid = (0 != m_objectId);
                                    }
                                    // in this case, extended data are useless, skip
                                    else
                                    {
                                        m_isValid = false;
                                    }
                                }
                                else
                                {
                                    m_isValid = false;
                                    return;
                                }
                            }
                            catch (InvalidCastException)
                            {
                                m_isValid = false;
                            }
                            catch (IndexOutOfRangeException)
                            {
                                m_isValid = false;
                            }

                            return;
                        }
                    }

                    // The application name is cleared whenever the buffer is not a recognised
                    // TB2008 record.
                    m_appName = null;
                }
            }
        }

        private ResultBuffer BuildXData(GwsFeatureInfo fromNode)
        {
            return BuildXDataHead(fromNode);
        }

        private ResultBuffer BuildHoleXData(GwsFeatureInfo fromNode)
        {
            return null;
        }

        private ResultBuffer BuildPolyXData(GwsFeatureInfo fromNode)
        {
            ResultBuffer returnValue = null;
                        
            return returnValue;
        }

        private enum ExtendedDataState
        {
            ToFalse = 0,
            ToTrue,
            Unchanged = -1
        }

        /// <summary>
        /// Gets the referenced entity.
        /// </summary>
        public Entity ReferencedEntity
        {
            get { return m_referencedEntity; }
        }

        /// <summary>
        /// Gets a value indicating whether this instance is valid.
        /// </summary>
        public bool IsValid
        {
            get { return m_isValid; }
        }

        /// <summary>
        /// Gets the name of the app.
        /// </summary>
        public string AppName
        {
            get
            {
                return m_appName;
            }
        }

        /// <summary>
        /// Gets the fid.
        /// </summary>
        public long Fid
        {
            get { return m_fid; }
        }

        /// <summary>
        /// Gets the name of the feature class.
        /// </summary>
        public string FeatureClass
        {
            get { return m_featureClass; }
        }

        /// <summary>
        /// Gets the type of the feature class.
        /// </summary>
        public string FeatureClassType
        {
            get { return m_featureClassType; }
        }

        /// <summary>
        /// Gets a value indicating whether this instance has elevation.
        /// </summary>
        public bool HasElevation
        {
            get { return m_hasElevation; }
        }

        /// <summary>
        /// Gets the identifier.
        /// </summary>
        public ConnectionIdentifier Identifier
        {
            get { return m_identifier; }
        }

        /// <summary>
        /// Gets the name of the map layer.
        /// </summary>
        public string MapLayerName
        {
            get { return m_mapLayerName; }
        }

        /// <summary>
        /// Gets a value indicating whether this instance has extended data.
        /// </summary>
        public bool HasExtendedData
        {
            get { return m_hasExtendedData; }
        }

        /// <summary>
        /// Gets the ring number.
        /// </summary>
        public int RingNumber
        {
            get { return m_ringNumber; }
        }

        /// <summary>
        /// Gets the holes count.
        /// </summary>
        public int HolesCount
        {
            get { return m_holesCount; }
        }

        /// <summary>
        /// Gets the object id.
        /// </summary>
        public long ObjectId
        {
            get { return m_objectId; }
        }

        /// <summary>
        /// Gets the parent object id.
        /// </summary>
        public long ParentObjectId
        {
            get { return m_parentObjectId; }
        }

        /// <summary>
        /// Gets a value indicating whether this instance is a polygon.
        /// </summary>
        public bool IsPolygon
        {
            get { return m_isPolygon; }
        }

        /// <summary>
        /// Gets a value indicating whether this instance is a line string.
        /// </summary>
        public bool IsLineString
        {
            // A line string is a valid record whose ring number is -1.
            get { return m_isValid && -1 == m_ringNumber; }
        }

        /// <summary>
        /// Gets the cached hole ids.
        /// </summary>
        public IList<long> HoleObjectIds
        {
            get { return m_holeObjectIds; }
        }

        /// <summary>
        /// Clears extended data.
        /// </summary>
        public void ClearExtended()
        {
            // Clears the hole ids that were read and the new ones together, and marks the extended
            // data for removal.
            m_extendedDataState = ExtendedDataState.ToFalse;
            m_holeObjectIds.Clear();
            m_newHoleIds.Clear();
        }

        /// <summary>
        /// Adds an inner ring to a polygon.
        /// </summary>
        /// <param name="hole">entity to add</param>
        /// <returns>a new GwsXDataHandler that wraps the new hole inner ring</returns>
        /// <exception cref="System.InvalidOperationException">is thrown if this instance is not a polygon or not an outer ring</exception>
        public GwsXDataHandler AddHole(Entity hole)
        {
            GwsXDataHandler returnValue = null;

            // Holes can only be added to a valid outer ring, which is ring 0.
            if ((!IsValid) || (!IsPolygon) || (0 != m_ringNumber)) // Don't even try
            {
                throw new InvalidOperationException("Don't call AddHole on an instance which is not valid or is not an (outer) polygon");
            }

            if (null == m_referencedEntity)
            {
                throw new InvalidOperationException("This GwsXDataHandler's entity has already been detached. Check the property \"Entity\" first.");
            }

            m_extendedDataState = ExtendedDataState.ToTrue;
            // The hole's own extended data is parsed first, and the fields copied below then
            // overwrite it with the owner's feature data.
            returnValue = new GwsXDataHandler(hole);
            returnValue.m_appName = m_appName;
            returnValue.m_identifier = m_identifier;
            returnValue.m_mapLayerName = m_mapLayerName;
            returnValue.m_featureClass = m_featureClass;
            returnValue.m_featureClassType = m_featureClassType;
            returnValue.m_hasElevation = m_hasElevation;
            returnValue.m_fid = m_fid;
            returnValue.m_isValid = true;
            returnValue.m_holesCount = 0;
            returnValue.m_objectId = hole.ObjectId.Handle.Value;
            // The new hole points back to this outer ring through the outer ring's handle value.
            returnValue.m_parentObjectId = m_objectId;
            returnValue.m_hasExtendedData = true;
            returnValue.m_extendedDataState = ExtendedDataState.ToTrue;
            returnValue.m_isPolygon = true;
            // The id is added before the count below, so the first new hole on a ring with no
            // existing holes gets ring number 1.
            m_newHoleIds.Add(returnValue.m_objectId);
            returnValue.m_ringNumber = m_holeObjectIds.Count + m_newHoleIds.Count;
            returnValue.m_currentNumberOfHoles = m_holeObjectIds.Count + m_newHoleIds.Count;

            return returnValue;
        }
        
        /// <summary>
        /// Detaches the entity.
        /// </summary>
        public void Detach()
        {
            // After detaching, AddHole throws until a new handler is created.
            m_referencedEntity = null;
        }



        private Entity m_referencedEntity;
        private bool m_isValid;
        private string m_appName;
        private long m_fid;
        private string m_featureClass;
        private string m_featureClassType;
        private bool m_hasElevation;
        private ConnectionIdentifier m_identifier;
        private string m_mapLayerName;
        private bool m_hasExtendedData;
        private long m_parentObjectId;
        private long m_objectId;
        private bool m_isPolygon;
        private int m_ringNumber;
        private int m_holesCount;

        private IList<long> m_holeObjectIds;

        private ExtendedDataState m_extendedDataState;
        private ExtendedDataState m_holesState;
        private int m_currentNumberOfHoles;
        private int m_currentBaseHoleIndex;
        private IList<long> m_newHoleIds;
        private long m_outerRingId;
    }
}
