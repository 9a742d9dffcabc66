// Stand-in for the CAD program's module loader (Autodesk.AutoCAD.Runtime.DynamicLinker, reached as
// SystemObjects.DynamicLinker) and its lenient resource manager (LenientResourceManager).
using System.Globalization;
using System.Resources;

namespace Autodesk.AutoCAD.Runtime
{
    public sealed class DynamicLinker
    {
        internal DynamicLinker() { }

        /// <summary>The language of the running product: the user's interface language.</summary>
        public int ProductLcid { get { return CultureInfo.CurrentUICulture.LCID; } }

        /// <summary>The stand-in loads no native (ARX) modules: it reports each as not loaded,
        /// on the command line when printit is set.</summary>
        public bool LoadModule(string fileName, bool printit, bool asCmd)
        {
            if (printit)
                CadHost.Host.Show("Unable to load " + fileName + ".");
            return false;
        }
    }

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

namespace Autodesk.AutoCAD.DatabaseServices
{
    public static partial class SystemObjects
    {
        private static readonly Runtime.DynamicLinker dynamicLinker = new Runtime.DynamicLinker();

        public static Runtime.DynamicLinker DynamicLinker { get { return dynamicLinker; } }
    }
}
