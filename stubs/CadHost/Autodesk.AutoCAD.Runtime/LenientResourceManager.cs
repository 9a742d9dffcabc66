// Stand-in for the CAD program's lenient resource manager (Autodesk.AutoCAD.Runtime.LenientResourceManager).
using System.Globalization;
using System.Resources;

namespace Autodesk.AutoCAD.Runtime
{
    /// <summary>A resource manager that answers null for a name or culture it has no resources for.</summary>
    public class LenientResourceManager : ResourceManager
    {
        public LenientResourceManager(System.Type resourceSource) : base(resourceSource) { }

        public override string GetString(string name, CultureInfo culture)
        {
            try
            {
                return base.GetString(name, culture);
            }
            catch (MissingManifestResourceException)
            {
                return null;
            }
        }
    }
}
