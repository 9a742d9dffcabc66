/*
 * Builds, loads and forwards calls to a proxy assembly for one subassembly. The static constructor
 * decides whether the proxy DLL beside this assembly must be regenerated from a template in the
 * host executable's folder, and compiles it with CodeDOM if so. It then loads the DLL and caches
 * one proxy instance and four MethodInfo handles in static fields. The instance methods only
 * invoke those cached methods, so every instance shares one proxy object, and an exception in the
 * static constructor leaves the type unusable.
 */
using System;
using System.Reflection;
using System.IO;
namespace Subassembly
{
    internal class 길어깨4_콘크리트다이크
    {
        /// <summary>
        /// The single proxy object shared by all instances; the four MethodInfo fields below are
        /// invoked against it.
        /// </summary>
        private static object _subassemblyProxy;
        private static MethodInfo _DrawMethod;
        private static MethodInfo _GetLogicalNamesMethod;
        private static MethodInfo _GetInputParametersMethod;
        private static MethodInfo _GetOutputParametersMethod;

        static 길어깨4_콘크리트다이크()
        {
            _subassemblyProxy = null;
            _DrawMethod = null;
            _GetLogicalNamesMethod = null;
            _GetInputParametersMethod = null;
            _GetOutputParametersMethod = null;

            // The proxy DLL is looked for next to this assembly, while the template is looked for
            // next to the running host executable, so the two folders can differ.
            string currentFolder = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            string proxyDllFile = Path.Combine(currentFolder, "4e06c5b36e8e46ceb029ad9f9dd144a9_Proxy.dll");
            string binFolder = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath);
            string templateFile = System.IO.Path.Combine(binFolder, "ProxyDllTemplate.tpl");
            // 如果模板文件被更新了，那么重新生成代理程序集
            bool needCompile = false;
            if (!File.Exists(proxyDllFile))
            {
                needCompile = true;
            }
            else if (File.Exists(templateFile))
            {
                // templateFileModifiedTime holds the DLL's write time and dllFileModifiedTime the
                // template's, so the test below is true when the DLL is older than the template.
                DateTime templateFileModifiedTime = File.GetLastWriteTime(proxyDllFile);
                DateTime dllFileModifiedTime = File.GetLastWriteTime(templateFile);
                if (templateFileModifiedTime < dllFileModifiedTime)
                {
                    needCompile = true;
                }
            }
            else
            {
                // Reached only when the proxy DLL exists but the template does not. The existing
                // proxy is loaded without recompiling.
                needCompile = false;
            }
            if (needCompile)
            {
                // Reached with a missing template only when the DLL is also missing, and then this
                // read throws, so the static constructor fails.
                string templateContent = File.ReadAllText(templateFile);
                // Fills the placeholders for class name, file name and version so the generated
                // source matches this type.
                string proxyContent = templateContent.Replace("%SubassemblyClassName_Proxy%", "길어깨4_콘크리트다이크");
                proxyContent = proxyContent.Replace("%XamlFileName_Proxy%", "4e06c5b36e8e46ceb029ad9f9dd144a9");
                proxyContent = proxyContent.Replace("%Version_Proxy%", "13.2.890.0");

                string dllFile1 = "System.Windows.Forms.dll";
                string dllFile2 = "Microsoft.CSharp.dll";
                string dllFile3 = "System.dll";
                string[] referencedAssemblies = new string[] { dllFile1, dllFile2, dllFile3 };
                // Deleting first means a failed compile leaves no DLL, so the next load takes the
                // recompile branch again.
                if (File.Exists(proxyDllFile)) File.Delete(proxyDllFile);
                CompileCodes(proxyContent, referencedAssemblies, proxyDllFile);
            }
            InitializeMethods(proxyDllFile);
        }
        private static void InitializeMethods(string dllFile)
        {
            // Any failure in loading, type lookup or instantiation is rethrown, so the type fails
            // to initialize with its cause.
            try
            {
                Assembly assembly = Assembly.LoadFrom(dllFile);
                // Passing true makes a missing type throw instead of returning null.
                Type proxyType = assembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.길어깨4_콘크리트다이크", true);
                _DrawMethod = proxyType.GetMethod("Draw");
                _GetLogicalNamesMethod = proxyType.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = proxyType.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = proxyType.GetMethod("GetOutputParameters");
                _subassemblyProxy = Activator.CreateInstance(proxyType);
            }
            catch(Exception)
            {
                throw;
            }
        }
        private static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {
            using (Microsoft.CSharp.CSharpCodeProvider cscp = new Microsoft.CSharp.CSharpCodeProvider())
            {
                // The third argument requests debug information, and GenerateExecutable set to
                // false makes the output a library rather than an executable.
                System.CodeDom.Compiler.CompilerParameters cp = new System.CodeDom.Compiler.CompilerParameters(assembliesReferenced, outputDLLPath, true);
                cp.GenerateExecutable = false;
                System.CodeDom.Compiler.CompilerResults cr = cscp.CompileAssemblyFromSource(cp, sourceCodes);
                // The loop appends every compiler message, warnings included, to the exception
                // text, but only errors cause the throw.
                if (cr.Errors.HasErrors)
                {
                     string errors = "";
                     foreach (System.CodeDom.Compiler.CompilerError error in cr.Errors)
                         errors += Environment.NewLine + error.ToString();
                     throw new System.ApplicationException("Failed to compile assembly from source!" + errors);
                }
            }
        }
        /// <summary>
        /// Each forwarding method passes no arguments and discards whatever the proxy method
        /// returns.
        /// </summary>
        public void Draw()
        {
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
    }
}
