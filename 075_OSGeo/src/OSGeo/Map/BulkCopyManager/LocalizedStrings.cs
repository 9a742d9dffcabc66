// The bulk copy program's string table (LocalizedStrings.resx beside this file): the texts its code
// looks up by key; each key of its code stands as its own text.
using System.Resources;

namespace OSGeo.Map.BulkCopyManager
{
    internal static class LocalizedStrings
    {
        private static readonly ResourceManager Resources =
            new ResourceManager("OSGeo.Map.BulkCopyManager.LocalizedStrings", typeof(LocalizedStrings).Assembly);

        /// <summary>The text of a key; a key the table lacks gives the key itself.</summary>
        public static string GetString(string key)
        {
            return Resources.GetString(key) ?? key;
        }
    }
}
