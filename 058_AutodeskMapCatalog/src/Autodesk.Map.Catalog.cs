/*
 * Looks up localized resources through one lazily created manager, and decides which catalog
 * resources an export includes. ResourceMgr wraps a System.Resources.ResourceManager bound to the
 * "Autodesk.Map.Catalog.CatalogRes" resources in this assembly. An optional CultureInfo set on the
 * shared instance is then used by every lookup. ResourceExportFilter holds three independent flags
 * that CanExport checks against a resource's type.
 */
#pragma warning disable 1591

namespace Autodesk.Map.Catalog
{
    using System.Globalization;
    using System.IO;
    using Autodesk.Map.Catalog.Resource;
    using Types = Autodesk.Map.Catalog.Resource.ResourceType;
    
    
    /// <summary>
    ///  A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    internal class ResourceMgr
    {
        
        /// <summary>
        /// Protected, so instances come from Instance or a subclass; a null culture means lookups
        /// use the thread's current UI culture.
        /// </summary>
        protected ResourceMgr()
        {
            _pCultureInfo = null;
            _pResourceManager = new System.Resources.ResourceManager("Autodesk.Map.Catalog.CatalogRes",
                                                                           this.GetType().Assembly);
        }
        
        /// <summary>
        ///  Returns the cached ResourceMgr instance.
        /// </summary>
        public static ResourceMgr Instance
        {
            // The first access creates the instance, and later calls return that same object, so a
            // culture set through it applies to all callers.
            get
            {
                if ((global::Autodesk.Map.Catalog.ResourceMgr._instance == null))
                {
                    global::Autodesk.Map.Catalog.ResourceMgr._instance = new global::Autodesk.Map.Catalog.ResourceMgr();
                }
                return global::Autodesk.Map.Catalog.ResourceMgr._instance;
            }
        }
        
        /// <summary>
        /// Passes the stored culture when one is set; otherwise the single-argument overload falls
        /// back to the current UI culture.
        /// </summary>
        public object GetObject(string name)
        {
            if (null != _pCultureInfo)
            {
                CultureInfo tempcule = _pCultureInfo;                 
                return ResourceManager.GetObject(name, tempcule);
            }
            else
            {            
                return ResourceManager.GetObject(name);
            }
        }
        /// <summary>
        /// Chooses the culture the same way as GetObject, for resources stored as streams.
        /// </summary>
        public UnmanagedMemoryStream GetStream(string name)
        {
            if (null != _pCultureInfo)
            {
                CultureInfo tempcule = _pCultureInfo;                
                return ResourceManager.GetStream(name, tempcule);
            }
            else {
            
                return ResourceManager.GetStream(name);
            }
        }

        /// <summary>
        /// Chooses the culture the same way as GetObject.
        /// </summary>
        public string GetString(string name)
        {
            string str = null;
            if (null != _pCultureInfo)
            {
                CultureInfo tempcule = _pCultureInfo;
                str = ResourceManager.GetString(name, tempcule);
            }                
            else {
                str = ResourceManager.GetString(name);
            }
            // ResourceManager.GetString returns null for a missing key, so this normalizes it to
            // string.Empty and callers never receive null.
            if (null == str)
                str = string.Empty;
            return str;
        }

        /// <summary>
        ///  Returns the cached ResourceManager instance used by this class.
        /// </summary>
        public System.Resources.ResourceManager ResourceManager
        {
            // The constructor already sets the field, so it is rebuilt here only if it has been
            // nulled through the protected member.
            get
            {
                if ((null == _pResourceManager))
                {
                    _pResourceManager = new System.Resources.ResourceManager("Autodesk.Map.Catalog.CatalogRes", this.GetType().Assembly);
                }
                return _pResourceManager;
            }
        }
        
        public CultureInfo CultureInfo
        {
            get
            {
                return _pCultureInfo;
            }
            // Assigning null restores lookups in the current UI culture.
            set
            {
                _pCultureInfo = value;
            }
        }
        
        protected System.Resources.ResourceManager _pResourceManager;
        protected CultureInfo _pCultureInfo;
        protected static ResourceMgr _instance = null;
    }

    /// <summary>
    ///根据设计好的 Filter 条件过滤导出信息。
    /// </summary>
    public class ResourceExportFilter
    {
        /// <summary>
        /// true 表示被导出。
        /// </summary>
        public bool IsExportFeatureSource
        {
            get
            {
                return(_isExportFeatureSource);
            }
            set
            {
                _isExportFeatureSource = value;
            }
        }

        /// <summary>
        /// true 表示被导出。
        /// </summary>
        public bool IsExportObjectClass
        {
            get
            {
                return(_isExportObjectClass);
            }
            set
            {
                _isExportObjectClass = value;
            }
        }

        /// <summary>
        /// true 表示被导出。
        /// </summary>
        public bool IsExportSelected
        {
            get
            {
                return(_isExportSelected);
            }
            set
            {
               _isExportSelected = value;
            }
        }
        
        /// <summary>
        /// true 表示能导出。
        /// </summary>
        /// <param name="resource">Resource.Resource 类型，表示被检查的资源对象。</param>
        /// <seealso cref="Autodesk.Map.Catalog.Resource.Resource"/>
        /// <returns>bool 类型，表示检查结果。</returns>
        public bool CanExport(Resource.Resource resource)
        {
            // Selected export overrides every type rule, including folders, documents and sets,
            // which are otherwise never exported.
            if (true == _isExportSelected)
                return (true);
            switch(resource.Type)
            {    
                // Coordinate systems are exported regardless of the other two flags.
                case Types.MXHCoordinateSystem:
                    return (true);
                // Example: with IsExportSelected false and IsExportFeatureSource true, a WMS
                // source returns true, while a folder returns false.
                case Types.MXHFeatureSourceResource:
                case Types.MXHRasterSourceResource:
			    case Types.MXHWmsSourceResource:
			    case Types.MXHWfsSourceResource:
			    case Types.MXHTopoResource:
                    if (true == _isExportFeatureSource)
                        return (true);
                    else
                        return (false);
                // Class and dictionary definitions follow only IsExportObjectClass, independent of
                // the feature-source flag.
                case Types.MXHClassDefinitionResource:
                case Types.MXHDictionaryDefinition:
                    if (true == _isExportObjectClass)
                        return (true);
                    else
                        return (false);
			    //是特殊的集合集
			    case Types.MXHImageSourceSet:
			    case Types.MXHRasterSourceSet:
			    case Types.MXHFolder:
			    case Types.MXHDocument:
			    // Any type without its own case, including ones added to ResourceType later, is
			    // excluded unless selected export is on.
			    default:
			    return (false);
            }           
        }
        /// <summary>
        /// All three flags default to false, so a new filter exports only coordinate systems until
        /// one is set.
        /// </summary>
        private bool _isExportFeatureSource;
        private bool _isExportObjectClass;
        private bool _isExportSelected;
    }
}
