using System;
using System.Globalization;
using System.IO;
using System.Resources;
using System.Text;

namespace Autodesk.Map.Metadata.ISO19139
{
    /// <summary>
    /// Shared accessor for the ISO19139Res strings, streams and objects. The single instance is
    /// created on first access to Instance.
    /// </summary>
    public class ResourceMgr
    {
        // Global Instance
        protected static ResourceMgr _instance = null;

        protected ResourceManager _pResourceManager;
        protected CultureInfo _pCultureInfo;

        /// <summary>
        /// Default Constructor
        /// </summary>
        protected ResourceMgr()
        {
            _pCultureInfo = null;
            // The base name is resolved in the assembly of the runtime type, so a derived class
            // from another assembly would look there.
            _pResourceManager = new ResourceManager("Autodesk.Map.Metadata.ISO19139.ISO19139Res", this.GetType().Assembly);
        }

        /// <summary>
        /// Gets the shared instance of this class.
        /// </summary>
        public static ResourceMgr Instance
        {
            get
            {
                if (_instance == null)
                {
                    _instance = new ResourceMgr();
                }
                return _instance;
            }
        }

        /// <summary>
        /// Gets an Object from the resources
        /// </summary>
        /// <param name="name">The name of the resource to retrieve.</param>
        /// <returns>The requested object if it exists, otherwise NULL</returns>
        public object GetObject(string name)
        {
            // With no culture set, the ResourceManager's own lookup applies, which uses the
            // current UI culture.
            if (CultureInfo != null)
            {
                return ResourceManager.GetObject(name, CultureInfo);
            }
            return ResourceManager.GetObject(name);
        }

        /// <summary>
        /// Gets a Stream from the resources
        /// </summary>
        /// <param name="name">The name of the resource to retrieve.</param>
        /// <returns>The requested stream if it exists, otherwise NULL.</returns>
        public UnmanagedMemoryStream GetStream(string name)
        {
            if (CultureInfo != null)
            {
                return ResourceManager.GetStream(name, CultureInfo);
            }
            return ResourceManager.GetStream(name);
        }

        /// <summary>
        /// Gets a string from the resources
        /// </summary>
        /// <param name="name">The name of the resource to retrieve.</param>
        /// <returns>The requested string if it exists, otherwise empty string.</returns>
        public string GetString(string name)
        {
            string s;
            if (CultureInfo != null)
            {
                s = ResourceManager.GetString(name, CultureInfo);
            }
            else
            {
                s = ResourceManager.GetString(name);
            }
            // A missing string key yields String.Empty, so GetString never returns null. GetObject
            // and GetStream still return null.
            if (s == null)
            {
                s = String.Empty;
            }
            return s;
        }

        /// <summary>
        /// Returns the base ResourceManager
        /// </summary>
        public ResourceManager ResourceManager
        {
            get
            {
                // The field is protected and may be cleared by a derived class. It is then
                // recreated with the same base name.
                if (_pResourceManager == null)
                {
                    _pResourceManager = new ResourceManager("Autodesk.Map.Metadata.ISO19139.ISO19139Res", this.GetType().Assembly);
                }
                return _pResourceManager;
            }
        }

        /// <summary>
        /// Gets or sets the cultureinfo for the resources.
        /// </summary>
        public CultureInfo CultureInfo
        {
            get
            {
                return _pCultureInfo;
            }
            // This is a shared instance, so setting the culture changes every later lookup by
            // every caller.
            set
            {
                _pCultureInfo = value;
            }
        }

    }
}
