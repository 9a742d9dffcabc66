using System;

namespace Autodesk.Aec.UI.Ribbon
{
    /// <summary>
    /// Services the ribbon helpers share for ribbon ids.
    /// </summary>
    public static class AecRibbonServices
    {
        /// <summary>
        /// An element id is made of letters, digits and underscores; the ribbon may follow it with
        /// the id of the group the element was loaded from. Returns the element id without it.
        /// </summary>
        public static string removeGroupId(string id)
        {
            if (id == null)
            {
                return null;
            }
            int end = 0;
            while (end < id.Length && (Char.IsLetterOrDigit(id[end]) || id[end] == '_'))
            {
                end++;
            }
            return id.Substring(0, end);
        }
    }
}
