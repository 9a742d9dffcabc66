/*
 * Builds a proxy library from a text template when it is missing or older than the template, then
 * loads it and binds four parameterless methods of one type by reflection. The static constructor
 * does the build and binding once, before the class is first used, and stores the results in
 * static fields. Every instance method forwards to the single shared proxy object.
 */
using System;
using System.CodeDom.Compiler;
using System.IO;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using Microsoft.CSharp;

namespace Subassembly
{
    internal class Protectie_Pereu
    {
        /// <summary>
        /// Shared by all instances, and set only by InitializeMethods.
        /// </summary>
        private static object _subassemblyProxy;
        private static MethodInfo _DrawMethod;
        private static MethodInfo _GetLogicalNamesMethod;
        private static MethodInfo _GetInputParametersMethod;
        private static MethodInfo _GetOutputParametersMethod;

        static Protectie_Pereu()
        {
            _subassemblyProxy = null;
            _DrawMethod = null;
            _GetLogicalNamesMethod = null;
            _GetInputParametersMethod = null;
            _GetOutputParametersMethod = null;

            string assemblyDir = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            // The proxy sits beside this assembly, but the template is looked up beside the host
            // executable, so the two may be in different folders.
            string proxyPath = Path.Combine(assemblyDir, "27320c6875b54aeea215911385d1a1dc_Proxy.dll");
            string applicationDir = Path.GetDirectoryName(Application.ExecutablePath);
            string templatePath = Path.Combine(applicationDir, "ProxyDllTemplate.tpl");

            bool needsBuild = false;

            if (!File.Exists(proxyPath))
            {
                needsBuild = true;
            }
            else
            {
                if (File.Exists(templatePath))
                {
                    DateTime proxyTime = File.GetLastWriteTime(proxyPath);
                    DateTime templateTime = File.GetLastWriteTime(templatePath);
                    // A proxy last written at 10:00 with a template saved at 11:00 is rebuilt;
                    // equal times keep the existing proxy.
                    if (proxyTime < templateTime) needsBuild = true;
                }
                else
                {
                    // With the library present but no template, the existing library is loaded as is.
                    needsBuild = false;
                }
            }

            if (needsBuild)
            {
                // A build reads the template, so the template must exist whenever the proxy does
                // not.
                string template = File.ReadAllText(templatePath);
                // Each placeholder is replaced at every occurrence; placeholders left in the
                // template stay in the source as written.
                string source = template.Replace("%SubassemblyClassName_Proxy%", "Protectie_Pereu");
                source = source.Replace("%XamlFileName_Proxy%", "27320c6875b54aeea215911385d1a1dc");
                source = source.Replace("%Version_Proxy%", "13.4.38.0");

                string[] references = new string[]
                {
                    "System.Windows.Forms.dll",
                    "Microsoft.CSharp.dll",
                    "System.dll"
                };

                // The old library is removed before compiling, so a failed compile leaves no proxy
                // and the next run tries again.
                if (File.Exists(proxyPath)) File.Delete(proxyPath);
                CompileCodes(source, references, proxyPath);
            }

            // Runs whether or not a build happened, so the proxy file must exist here.
            InitializeMethods(proxyPath);
        }

        private static void InitializeMethods(string dllFile)
        {
            // Any load, lookup or instantiation failure is passed on with its original cause.
            try
            {
                Assembly proxyAssembly = Assembly.LoadFrom(dllFile);
                // Passing true makes a missing type throw here instead of returning null.
                Type proxyType = proxyAssembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.Protectie_Pereu", true);
                // GetMethod finds public methods by name only; an overloaded name raises an
                // ambiguity error.
                _DrawMethod = proxyType.GetMethod("Draw");
                _GetLogicalNamesMethod = proxyType.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = proxyType.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = proxyType.GetMethod("GetOutputParameters");
                _subassemblyProxy = Activator.CreateInstance(proxyType);
            }
            catch (Exception)
            {
                throw;
            }
        }

        private static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {
            // The third argument asks the compiler for debug information, and the output goes
            // straight to the given path.
            CompilerParameters parameters = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
            parameters.GenerateExecutable = false;

            using (CSharpCodeProvider provider = new CSharpCodeProvider())
            {
                CompilerResults results = provider.CompileAssemblyFromSource(parameters, new string[] { sourceCodes });
                if (results.Errors.HasErrors)
                {
                    StringBuilder errors = new StringBuilder();
                    foreach (CompilerError error in results.Errors)
                    {
                        errors.AppendLine(error.ToString());
                    }
                    // The compiler messages follow the fixed text with no separator, one message
                    // per line.
                    throw new ApplicationException("Failed to compile assembly from source!" + errors.ToString());
                }
            }
        }

        public void Draw()
        {
            // Passing null arguments means the proxy method must take no parameters; any return
            // value is dropped.
            _DrawMethod.Invoke(_subassemblyProxy, null);
        }

        public void GetLogicalNames()
        {
            _GetLogicalNamesMethod.Invoke(_subassemblyProxy, null);
        }

        public void GetOutputParameters()
        {
            _GetOutputParametersMethod.Invoke(_subassemblyProxy, null);
        }

        public void GetInputParameters()
        {
            _GetInputParametersMethod.Invoke(_subassemblyProxy, null);
        }

        /// <summary>
        /// Holds no state; by the time it runs, the static constructor has already loaded the
        /// proxy.
        /// </summary>
        public Protectie_Pereu()
        {
        }
    }
}
