// Stand-in for the CAD program's roamable settings folder (system variable ROAMABLEROOTPREFIX,
// with a trailing separator; made when missing) and the core application's system variables.
using System;
using System.IO;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class SystemVariableCollection
    {
        internal SystemVariableCollection()
        {
            string root = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "CadHost");
            Directory.CreateDirectory(root);
            Set("ROAMABLEROOTPREFIX", root + Path.DirectorySeparatorChar);
        }
    }
}

namespace Autodesk.AutoCAD.ApplicationServices.Core
{
    public static partial class Application
    {
        public static object GetSystemVariable(string name) { return ApplicationServices.Application.GetSystemVariable(name); }
    }
}
