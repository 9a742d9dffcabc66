/*
 * Provides one lazily created, shared access point to the MetadataRes resources embedded in this
 * assembly. Callers go through Instance, then GetString, GetObject or GetStream. Each lookup uses
 * CultureInfo when it is set, and otherwise the ResourceManager's default of the current UI
 * culture. GetString turns a missing resource into an empty string, while GetObject and GetStream
 * pass back whatever ResourceManager returns.
 */
using System;
using System.IO;
using System.Globalization;
using System.Resources;

namespace Autodesk.Map.Metadata
{
    public class ResourceMgr
    {
        protected static ResourceMgr _instance = null;

        public static ResourceMgr Instance
        {
            get
            {
                // Created on first access; the constructor is protected, so outside code other
                // than subclasses gets the shared object only through this property.
                if (_instance == null)
                {
                    _instance = new ResourceMgr();
                }

                return _instance;
            }
        }

        protected ResourceMgr()
        {
            _pCultureInfo = null;
            _pResourceManager = new ResourceManager("Autodesk.Map.Metadata.MetadataRes", this.GetType().Assembly);
        }

        public object GetObject(string name)
        {
            if (CultureInfo != null)
            {
                return ResourceManager.GetObject(name, CultureInfo);
            }
            else
            {
                return ResourceManager.GetObject(name);
            }
        }

        public UnmanagedMemoryStream GetStream(string name)
        {
            if (CultureInfo != null)
            {
                return ResourceManager.GetStream(name, CultureInfo);
            }
            else
            {
                return ResourceManager.GetStream(name);
            }
        }

        public string GetString(string name)
        {
            string retValue;
            if (CultureInfo != null)
            {
                retValue = ResourceManager.GetString(name, CultureInfo);
            }
            else
            {
                retValue = ResourceManager.GetString(name);
            }

            // A missing key yields String.Empty, so callers such as the DisplayName properties
            // never receive null.
            if (retValue == null)
            {
                retValue = String.Empty;
            }

            return retValue;
        }

        protected ResourceManager _pResourceManager = null;
        public ResourceManager ResourceManager
        {
            get
            {
                // The constructor already sets this field, so this fallback only matters if a
                // subclass clears it.
                if (_pResourceManager == null)
                {
                    _pResourceManager = new ResourceManager("Autodesk.Map.Metadata.MetadataRes", this.GetType().Assembly);
                }
                return _pResourceManager;
            }
        }

        protected CultureInfo _pCultureInfo = null;
        public CultureInfo CultureInfo
        {
            get
            {
                return _pCultureInfo;
            }
            // Setting null sends later lookups back to the default culture.
            set
            {
                _pCultureInfo = value;
            }
        }
    }
}
