using System;
using System.Reflection;
using System.Resources;
using System.Globalization;
using System.Text;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.Aec.UI.Ribbon
{
    /// <summary>
    /// Loads interface strings in the product's language from the resources built into this
    /// assembly.
    /// </summary>
    public static class StringResourceManager
    {
        /// <summary>
        /// m_cultureInfo doubles as the "initialized" flag; the two fields are always set together.
        /// </summary>
        private static CultureInfo m_cultureInfo = null; //inisitalized when first used
        private static ResourceManager m_resourceManager = null; //inisitalized when first used

        /// <summary>
        /// Always returns non-null: the resource text when found, otherwise the name itself.
        /// </summary>
        public static string GetString(string name)
        {
            //initialize ResourceManager and CultureInfo first (only first call to GetString does anything)
            initializeResourceManager();
        
            //retrieve the string if the ResourceManager is valid
            string s = null;
            try
            {
                // Looks up the product culture, with the resource manager falling back through
                // parent cultures to the neutral resources.
                s = m_resourceManager.GetString(name, m_cultureInfo);
                if( s != null ) return s;
            }
            catch (MissingManifestResourceException mmre) {
				string myMessage = mmre.Message;
            }
            catch (MissingSatelliteAssemblyException msae) {
				string myMessage = msae.Message;
            }

			//we will fallback on just returning a non-resource-file based string (such as for debugging)
			return name;
        }
        
        public static ResourceManager ResourceManager //get the ResourceManager (inisitalized when first used)
        {
            get {
                    initializeResourceManager();
                    return m_resourceManager;
            }
        }

        public static CultureInfo CultureInfo //get the CultureInfo (inisitalized when first used)
        {
            get {
                    initializeResourceManager();
                    return m_cultureInfo;
            }
        }

        /// <summary>
        /// The lazy setup has no lock, so two threads calling at the same time could each build a
        /// resource manager.
        /// </summary>
        private static void initializeResourceManager( ) {
            if( m_cultureInfo == null ) {
                // Culture comes from the running product's language id, not the operating system's
                // UI culture. Passing true lets the user's overrides of that culture apply.
                m_cultureInfo = new CultureInfo(SystemObjects.DynamicLinker.ProductLcid, true);
                Assembly myAssembly = Assembly.GetExecutingAssembly();

                // Has to match the root namespace and path of the embedded .resources file, or
                // every lookup ends in the MissingManifestResourceException path.
                String myBaseName = "Autodesk.Aec.UI.Ribbon.res.Strings.AecRibbonStrings";
                m_resourceManager = new ResourceManager( myBaseName , myAssembly);
            }
        }
    }

}
