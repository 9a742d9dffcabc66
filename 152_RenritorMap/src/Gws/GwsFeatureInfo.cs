namespace Renritor.Map.Gws
{
    using System.Collections.Generic;
    using Autodesk.AutoCAD.DatabaseServices;
    using Autodesk.AutoCAD.EditorInput;
    using Renritor.Graphic;
    using ValueType = System.ValueType;

    /// <summary>
    /// Holds information about geodata connection, renritor featre classes and FIDs for AutoCAD picked entities.
    /// </summary>
    public partial class GwsRenritorFeatureInfo
    {
        /// <summary>
        /// The feature's ID in the current data store.
        /// </summary>
        public long Fid
        {
            get { return m_fid; }
        }

        /// <summary>
        /// The feature's feature class name in the current data store.
        /// </summary>
        public string FeatureClassName
        {
            get { return m_featureClassName; }
        }
        
        /// <summary>
        /// Holds the data store connection.
        /// </summary>
        public GwsDataStoreConnection DataStoreConnection
        {
            get { return m_dataStoreConnection; }
        }

        /// <summary>
        /// Holds the Map3D layer, should this feature be part of a Map3D layer.
        /// </summary>
        public string Map3DLayerName
        {
            get { return m_map3DLayerName; }
        }

        internal GwsRenritorFeatureInfo(long fid,
                                        string featureClassName, // not localizable
                                        GwsDataStoreConnection dataStoreConnection,
                                        string layerFormat,
                                        string map3DLayerName)
        {
            m_fid = fid;
            m_featureClassName = featureClassName;
            m_dataStoreConnection = dataStoreConnection;
            // The layer format string is turned into a feature class type once, when the object is
            // built.
            m_featureClassType = Renritor.Data.FeatureClass.GetFeatureClassType(layerFormat);
            m_map3DLayerName = map3DLayerName;
        }

        private long m_fid;
        private string m_featureClassName;
        private GwsDataStoreConnection m_dataStoreConnection;
        private Renritor.Data.FeatureClassType m_featureClassType;
        private string m_map3DLayerName;
    }

    /// <summary>
    /// Holds information about an AutoCAD graphic entity including a geometry object for further operations.
    /// </summary>
    public class GwsAutoCadFeatureInfo
    {
        /// <summary>
        /// Holds an object ID referencing the picked AutoCAD graphic entity.
        /// </summary>
        public ObjectId AutoCadObjectId
        {
            get { return m_autoCadObjectId; }
        }

        /// <summary>
        /// Holds the object's cached ID.
        /// </summary>
        public int CacheId
        {
            get { return m_cacheId; }
        }

        /// <summary>
        /// Holds the renritor geometry object for further renritor operations.
        /// </summary>
        public Geometry Geometry
        {
            get { return m_geometry; }
        }

        /// <summary>
        /// Holds the picked point
        /// </summary>
        public ValueType PickPoint
        {
            get { return m_ecsPickPoint; }
            internal set { m_ecsPickPoint = value; }
        }

        /// <summary>
        /// The collection of user defined attributes.
        /// </summary>
        public List<GwsAttribute> GwsAttributes
        {
            get { return m_gwsAttributes; }
        }

        /// <summary>
        /// Gets a user defined attribute specified by its column name.
        /// </summary>
        /// <param name="column">The column name to be retrieved.</param>
        /// <returns>The attribute object if there exists a corresponding attribute, null, if not.</returns>
        public GwsAttribute GetAttribute(string column) // not localizable
        {
            GwsAttribute attribute = null;

            // Returns the first attribute whose column matches exactly; the comparison is ordinal
            // and case-sensitive, and internal attributes are not searched.
            if (null != m_gwsAttributes)
            {
                foreach (GwsAttribute attr in m_gwsAttributes)
                {
                    attribute = attr;

                    if (attribute.DataColumn == column)
                    {
                        return attribute;
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// True, if the picked point has elevation data (z value).
        /// </summary>
        public bool HasElevation
        {
            get { return m_hasElevation; }
        }

        internal GwsAutoCadFeatureInfo(ObjectId autoCadObjectId,
                                       int cacheId,
                                       Geometry geometry)
        {
            // Without a pick point or attributes, PickPoint is null and both attribute collections
            // are empty but never null.
            initialize(autoCadObjectId, cacheId, geometry, null, false, null);
        }

        internal GwsAutoCadFeatureInfo(ObjectId autoCadObjectId,
                                       int cacheId,
                                       Geometry geometry,
                                       ValueType ecsPickPoint)
        {
            initialize(autoCadObjectId, cacheId, geometry, ecsPickPoint, false, null);
        }

        internal GwsAutoCadFeatureInfo(ObjectId autoCadObjectId,
                                       int cacheId,
                                       Geometry geometry,
                                       ValueType ecsPickPoint,
                                       bool hasElevation,
                                       List<GwsAttribute> attributes)
        {
            initialize(autoCadObjectId, cacheId, geometry, ecsPickPoint, hasElevation, attributes);
        }

        /// <summary>
        /// Looks only at internal attributes, such as the alignments; it returns null when the
        /// column is absent.
        /// </summary>
        internal GwsAttribute FindAttribute(string column) // not localizable
        {
            GwsAttribute returnValue = null;

            returnValue = null;
            // TryGetValue leaves the result null on a miss, so no exception is thrown for unknown
            // columns.
            m_internalGwsAttributes.TryGetValue(column, out returnValue);

            return returnValue;
        }

        private void initialize(ObjectId autoCadObjectId,
                                int cacheId,
                                Geometry geometry,
                                System.ValueType ecsPickPoint,
                                bool hasElevation,
                                List<GwsAttribute> attributes)
        {
            GwsAttribute attribute = null;

            m_autoCadObjectId = autoCadObjectId;
            m_cacheId = cacheId;
            m_geometry = geometry;
            m_ecsPickPoint = ecsPickPoint;
            m_hasElevation = hasElevation;
            // Both collections are always created new, so callers get a separate list from the one
            // they passed in.
            m_gwsAttributes = new List<GwsAttribute>();
            m_internalGwsAttributes = new Dictionary<string, GwsAttribute>();

            if (null != attributes)
            {
                foreach (GwsAttribute current in attributes)
                {
                    attribute = current;

                    // The attributes are split by the Internal flag: internal ones go to the
                    // dictionary keyed by column, the rest keep their order in the public list.
                    if (attribute.Internal)
                    {
                        // Dictionary.Add throws ArgumentException if two internal attributes share
                        // a column name.
                        m_internalGwsAttributes.Add(attribute.DataColumn, attribute);
                    }
                    else
                    {
                        m_gwsAttributes.Add(attribute);
                    }
                }
            }
        }

        private ObjectId m_autoCadObjectId;
        private int m_cacheId;
        private Geometry m_geometry;
        private ValueType m_ecsPickPoint;
        private bool m_hasElevation;
        private List<GwsAttribute> m_gwsAttributes;
        private IDictionary<string, GwsAttribute> m_internalGwsAttributes;
    }

    /// <summary>
    /// Manages a feature information object.
    /// </summary>
    public class GwsFeatureInfo
    {
        /// <summary>
        /// Holds information about a renritor feature.
        /// </summary>
        public GwsRenritorFeatureInfo RenritorInfo
        {
            get { return m_renritorInfo; }
        }

        /// <summary>
        /// Holds information about a referenced AutoCAD graphic.
        /// </summary>
        public GwsAutoCadFeatureInfo AutoCadInfo
        {
            get { return m_autoCadInfo; }
        }

        internal GwsFeatureInfo(GwsRenritorFeatureInfo renritorInfo,
                                GwsAutoCadFeatureInfo autoCadInfo)
        {
            m_renritorInfo = renritorInfo;
            m_autoCadInfo = autoCadInfo;
        }

        private GwsRenritorFeatureInfo m_renritorInfo;
        private GwsAutoCadFeatureInfo m_autoCadInfo;
    }

    /// <summary>
    /// Represents *the* information about feature info selection results consisting of a status and a list of feature info
    /// objects.
    /// </summary>
    public class GwsFeatureInfoSelectionResult
    {
        /// <summary>
        /// The selection result's status
        /// </summary>
        public PromptStatus Status
        {
            get { return m_status; }
        }

        /// <summary>
        /// The list of feature infos from a selection result.
        /// </summary>
        public IList<GwsFeatureInfo> FeatureInfos
        {
            get { return m_featureInfos; }
        }

        internal GwsFeatureInfoSelectionResult(PromptStatus status,
                                               IList<GwsFeatureInfo> featureInfos)
        {
            m_status = status;
            m_featureInfos = featureInfos;
        }

        private PromptStatus m_status;
        private IList<GwsFeatureInfo> m_featureInfos;
    }

    /// <summary>
    /// Represents selection results derived from AutoCAD graphics.
    /// </summary>
    public class GwsAutoCadFeatureInfoSelectionResult
    {
        /// <summary>
        /// The selection result's status as an AutoCAD PromptStatus.
        /// </summary>
        public PromptStatus Status
        {
            get { return m_status; }
        }

        /// <summary>
        /// The selection result's candidates.
        /// </summary>
        public IList<GwsAutoCadFeatureInfo> FeatureInfos
        {
            get { return m_featureInfos; }
        }

        internal GwsAutoCadFeatureInfoSelectionResult(PromptStatus status,
                                                      IList<GwsAutoCadFeatureInfo> featureInfos)
        {
            m_status = status;
            m_featureInfos = featureInfos;
        }

        private PromptStatus m_status;
        private IList<GwsAutoCadFeatureInfo> m_featureInfos;
    }
}
