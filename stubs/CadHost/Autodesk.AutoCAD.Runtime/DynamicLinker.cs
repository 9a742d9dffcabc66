// Stand-in for the CAD program's module loader (Autodesk.AutoCAD.Runtime.DynamicLinker, reached as
// SystemObjects.DynamicLinker): it loads no native (ARX) modules.
namespace Autodesk.AutoCAD.Runtime
{
    public partial class DynamicLinker
    {
        internal DynamicLinker() { }

        /// <summary>Reports each module as not loaded, on the command line when printit is set.</summary>
        public bool LoadModule(string fileName, bool printit, bool asCmd)
        {
            if (printit)
                CadHost.Host.Show("Unable to load " + fileName + ".");
            return false;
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
