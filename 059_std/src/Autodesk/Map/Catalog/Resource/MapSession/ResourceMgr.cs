/*
 * Lazily created singleton that wraps a ResourceManager for the MapSessionRes resources in this
 * class's assembly. GetObject, GetStream and GetString pass the optional CultureInfo through when
 * it is set. When it is not set, they fall back to ResourceManager's default lookup, which uses
 * the current UI culture. GetString turns a missing entry into an empty string. GetObject and
 * GetStream return whatever ResourceManager gives for a missing name.
 */
using System.Globalization;
using System.Resources;
using IO = System.IO;

namespace Autodesk.Map.Catalog.Resource.MapSession
{
    internal class ResourceMgr
    {
        /// <summary>
        /// Created on the first read of Instance and shared by every later caller.
        /// </summary>
        protected static ResourceMgr _instance = null;
        protected ResourceManager _pResourceManager;
        protected CultureInfo _pCultureInfo;

        protected ResourceMgr()
        {
            _pCultureInfo = null;
            // GetType().Assembly resolves against the runtime type, so a subclass would look up
            // resources in its own assembly.
            _pResourceManager = new ResourceManager("Autodesk.Map.Catalog.Resource.MapSession.MapSessionRes", GetType().Assembly);
        }

        public static ResourceMgr Instance
        {
            get
            {
                if (null == _instance)
                {
                    // The check and the assignment are not synchronized.
                    _instance = new ResourceMgr();
                }

                return _instance;
            }
        }

        #region PublicMethods
        public object GetObject(string name)
        {
            if (null != _pCultureInfo)
            {
                CultureInfo pCultureInfo = _pCultureInfo;
                return ResourceManager.GetObject(name, pCultureInfo);
            }
            else
            {
                return ResourceManager.GetObject(name);
            }
        }

        public IO.UnmanagedMemoryStream GetStream(string name)
        {
            if (null != _pCultureInfo)
            {
                CultureInfo pCultureInfo = _pCultureInfo;
                return ResourceManager.GetStream(name, pCultureInfo);
            }
            else
            {
                return ResourceManager.GetStream(name);
            }
        }

        public string GetString(string name)
        {
            string str;
            if (null != _pCultureInfo)
            {
                CultureInfo pCultureInfo = _pCultureInfo;
                str = ResourceManager.GetString(name, pCultureInfo);
            }
            else
            {
                str = ResourceManager.GetString(name);
            }

            if (null == str)
            {
                // Callers get an empty string rather than null, so they can use the result
                // directly.
                str = string.Empty;
            }

            return str;
        }

        public ResourceManager ResourceManager
        {
            get
            {
                // Rebuilt here as well as in the constructor, in case a subclass clears the
                // protected field.
                if (null == _pResourceManager)
                {
                    _pResourceManager = new ResourceManager("Autodesk.Map.Catalog.Resource.MapSession.MapSessionRes", GetType().Assembly);
                }

                return _pResourceManager;
            }
        }

        public CultureInfo CultureInfo
        {
            get { return _pCultureInfo; }
            // Set to null to go back to the current UI culture for later lookups.
            set { _pCultureInfo = value; }
        }
        #endregion
    }
}
