// The part's localized strings, kept in its resource file (Properties/Resources.resx), by lookup id.
namespace Autodesk.Gis.Map.Shared
{
    internal abstract class LocalizedStrings
    {
        /// <summary>
        /// A missing id gives an empty string.
        /// </summary>
        public static string GetString(string name)
        {
            return Autodesk.Gis.Map.Shared.Properties.Resources.ResourceManager.GetString(name) ?? "";
        }
    }
}
