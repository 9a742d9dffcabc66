namespace Autodesk.Map.Metadata.FGDC
{
    using System;
    using System.Text;
    using System.IO;
    using System.Globalization;
    using System.Reflection;
    using System.Resources;
    using Autodesk.Map.Metadata.Common.UI;
    using Autodesk.Map.Metadata;

    /// <summary>
    /// This class holds the current culture information in a static member for 
    /// easy access in the library.
    /// 
    /// It also provides methods to access all string, image and stream resources 
    /// contained in the embedded resource file.
    /// </summary>
    public class ResourceMgr
    {
        #region member variables

        /// <summary>
        /// Singleton ResourceMgr instance
        /// </summary>
        protected static ResourceMgr _instance;

        /// <summary>
        /// Resource manager
        /// </summary>
        protected ResourceManager _pResourceManager;

        /// <summary>
        /// Current culture
        /// </summary>
        protected CultureInfo _pCultureInfo;

        #endregion


        #region Constructor / Destructor

        /// <summary>
        /// Creates the resource manager for this assembly's resources
        /// </summary>
        protected ResourceMgr()
        {
            _pCultureInfo = null;
            // The base name must match the embedded resource's full name. GetType().Assembly
            // refers to a subclass's assembly when the protected constructor is reached from a
            // derived class.
            _pResourceManager = new ResourceManager("Autodesk.Map.Metadata.FGDC.FGDCRes", this.GetType().Assembly);
        }

        #endregion
        #region Singleton Access instance method

        /// <summary>
        /// Singleton ResourceMgr instance
        /// </summary>
        public static ResourceMgr Instance
        {
            get
            {
                // Created on first access and reused after that.
                if (_instance == null)
                    _instance = new ResourceMgr();
                return _instance;
            }
        }
        #endregion

        #region Manger public methods
        public object GetObject(string name)
        {
            // With CultureInfo left null, ResourceManager falls back to the thread's
            // CurrentUICulture.
            if (CultureInfo != null)
                return ResourceManager.GetObject(name, CultureInfo);
            else
                return ResourceManager.GetObject(name);
        }

        public UnmanagedMemoryStream GetStream(string name)
        {
            if (CultureInfo != null)
                return ResourceManager.GetStream(name, CultureInfo);
            else
                return ResourceManager.GetStream(name);
        }

        public string GetString(string name)
        {
            string retVal;

            if (CultureInfo != null)
                retVal = ResourceManager.GetString(name, CultureInfo);
            else
                retVal = ResourceManager.GetString(name);

            // A missing key yields String.Empty, never null, so callers can pass the result
            // straight to string.Format or to Items.Add.
            if (retVal == null)
                retVal = String.Empty;

            return retVal;
        }
        #endregion

        #region public manger members

        /// <summary>
        /// Resource Manager
        /// </summary>
        public ResourceManager ResourceManager
        {
            get
            {
                // Rebuilt here if a subclass has set the field to null.
                if (_pResourceManager == null)
                    _pResourceManager = new ResourceManager("Autodesk.Map.Metadata.FGDC.FGDCRes", this.GetType().Assembly);
                return _pResourceManager;
            }
        }

        /// <summary>
        /// Culture info
        /// </summary>
        public CultureInfo CultureInfo
        {
            get { return _pCultureInfo; }
            // Affects only later lookups. Strings already fetched, such as combo box items and
            // projection parameter labels, keep the culture they were read in.
            set { _pCultureInfo = value; }
        }
        #endregion
    }
}
