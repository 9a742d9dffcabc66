/*
 * Looks up localized strings by name through a lenient resource manager created on the first call
 * and reused for every later lookup.
 */
using System.Resources;

namespace Autodesk.Aec
{
    public class LayerManagerStrings
    {
        static System.Resources.ResourceManager rm_;

        public static string GetString(string name)
        {
            if (rm_ == null)
            {
                rm_ = new Autodesk.AutoCAD.Runtime.LenientResourceManager(typeof(LayerManagerStrings));
            }
            return rm_.GetString(name);
        }
    }
}
