using System.Reflection;
using System.Resources;

namespace Autodesk.Gis.Map.CoordinateSystem.Tracker
{
    public class LocalizedStrings
    {
        private LocalizedStrings()
        {
        }

        /// <summary>
        /// Resource names must match the embedded Properties.Resource base name in this assembly.
        /// </summary>
        static ResourceManager rm = new ResourceManager(
            "Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource",
            typeof(LocalizedStrings).Assembly);

        /// <summary>
        /// Returns ResourceManager
        /// </summary>
        public static ResourceManager ResourceManager
        {
            get { return rm; }
        }

        /// <summary>
        /// Returns dialog box string corresponding to key
        /// </summary>
        /// <param name="id">Hash key for dialog box</param>
        /// <returns>Dialog box string</returns>
        public static string GetString(string id)
        {
            // Returns null for a missing key, which callers then pass on as label or combo text.
            return rm.GetString(id);
        }
    }
}
