/*
 * Creates, on first use, a single shared access point to the plot API's localized strings.
 * Instance builds one PltResources the first time it is read. Its ResourceManager reads the
 * "Api.Api" resources from the assembly of the instance's runtime type, and GetString looks names
 * up in the CultureInfo set on it, or without a culture when that property is null.
 */
using System;
using System.Globalization;
using System.Reflection;
using System.Resources;

namespace Renritor.Plot.Api
{
    public class PltResources
    {
        #region Fields

        /// <summary>
        /// Protected, like the constructor and fields, so a derived class can supply its own
        /// instance or resource manager.
        /// </summary>
        protected static PltResources _instance = null;

        #endregion Fields

        /// <summary>
        /// CultureInfo for current resource manager
        /// If set to null then assembly culture is used
        /// </summary>
        public CultureInfo CultureInfo
        {
            get
            {
                CultureInfo ret = _pCultureInfo;
                return ret;
            }
            set
            {
                _pCultureInfo = value;
            }
        }
        protected System.Resources.ResourceManager _pResourceManager;
        protected CultureInfo _pCultureInfo;


        #region New Members
        
        protected PltResources()
        {
            _pCultureInfo = null;
            // Uses GetType() rather than typeof(PltResources), so a subclass loads its resources
            // from its own assembly.
            _pResourceManager = new System.Resources.ResourceManager("Api.Api", this.GetType().Assembly);
        }
        public static PltResources Instance
        {
            get 
            {
                if (_instance == (PltResources) null)
                {
                    _instance = new PltResources();
                }
                
                return _instance;
            }
        }
        #endregion New Members
        #region GetString-Methods
        /// <summary>
        /// Gets a resource string
        /// </summary>
        /// <param name="name">Name of the resource string</param>
        /// <returns>String or string.Empty if string not found, exact error message is in  MissingManifestResourceException.Message </returns>
        public string GetString(string name)
        {
            // There are three outcomes: a found string is returned as is; a name absent from the
            // resources makes ResourceManager return null, which becomes string.Empty; a missing
            // resource set throws MissingManifestResourceException, and its Message text is
            // returned in place of the string.
            string ret = null;
            System.Resources.MissingManifestResourceException ex = null;
            try
            {
                if (this.CultureInfo != null)
                {
                    ret = _pResourceManager.GetString(name, this.CultureInfo);
                }
                else
                {
                    ret = _pResourceManager.GetString(name);
                }
            }
            catch (MissingManifestResourceException ex2)
            {
                ex = ex2;
                ret = ex.Message;
            }
            if (null == ret)
            {
                ret = string.Empty;
            }
            
            return ret;
        }
        #endregion GetString-Methods
    }

}
