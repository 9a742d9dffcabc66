// Stand-in for the civil add-on's proxy template (ProxyDllTemplate.tpl, installed beside the CAD
// program): the source of the proxy class a generated subassembly compiles into <design>_Proxy.dll.
// %SubassemblyClassName_Proxy%, %XamlFileName_Proxy% and %Version_Proxy% are replaced by the
// subassembly. Compiled against System, System.Windows.Forms and Microsoft.CSharp only, the class
// finds the add-on's runtime for designed subassemblies among the loaded assemblies and forwards
// each call to it with the class name, the design and its version.
using System;
using System.Reflection;

namespace Autodesk.SubassemblyComposer.CivilRuntime
{
    public class %SubassemblyClassName_Proxy%
    {
        private const string ClassName = "%SubassemblyClassName_Proxy%";
        private const string Design = "%XamlFileName_Proxy%";
        private const string Version = "%Version_Proxy%";

        private static void Forward(string method)
        {
            foreach (Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
            {
                if (assembly.GetName().Name == "CivilHost")
                {
                    Type runtime = assembly.GetType("CivilHost.DesignedSubassembly", true);
                    runtime.GetMethod(method).Invoke(null, new object[] { ClassName, Design, Version });
                    return;
                }
            }
            throw new InvalidOperationException("The civil add-on's runtime is not loaded.");
        }

        public void Draw() { Forward("Draw"); }

        public void GetLogicalNames() { Forward("GetLogicalNames"); }

        public void GetInputParameters() { Forward("GetInputParameters"); }

        public void GetOutputParameters() { Forward("GetOutputParameters"); }
    }
}
