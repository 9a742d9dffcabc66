/*
 * Looks up localized strings by name through one shared ResourceManager over this assembly's
 * embedded resources; an unknown name returns null.
 */
using System.Reflection;
using System.Resources;

namespace Autodesk.Gis.Map.DataConnect.Plugins
{
    /// <summary>
    /// Local string resource lookup.
    /// </summary>
    public class Resources
    {
        private Resources() { }

        public static string GetString(string name)
        {
            return rm.GetString(name);
        }

        static System.Resources.ResourceManager rm = new ResourceManager("Autodesk.Gis.Map.DataConnect.Plugins.AcMapDataConnectPlugins", System.Reflection.Assembly.GetExecutingAssembly());
    }
}
