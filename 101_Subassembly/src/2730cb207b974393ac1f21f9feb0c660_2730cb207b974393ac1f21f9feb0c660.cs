/*
 * Keeps a compiled proxy DLL beside the executing assembly and forwards calls to it through
 * reflection. The static constructor rebuilds the DLL from a template beside the host executable
 * when the DLL is missing or older than that template, then loads it. Rebuilding swaps three
 * placeholders in the template text and compiles the result with the CodeDom C# provider. Every
 * instance forwards to one shared proxy object through cached MethodInfo fields, so all state
 * lives in the proxy. That state exists only after the static constructor finishes.
 */
namespace Subassembly
{
    using System;


    internal class 복선_철도
    {
        /// <summary>
        /// Single proxy object shared by every instance; it is created once in InitializeMethods
        /// after the DLL loads.
        /// </summary>
        private static object _subassemblyProxy;
        /// <summary>
        /// Cached reflection handles, looked up by name on the proxy type. They stay null until
        /// InitializeMethods runs.
        /// </summary>
        private static System.Reflection.MethodInfo _DrawMethod;
        private static System.Reflection.MethodInfo _GetLogicalNamesMethod;
        private static System.Reflection.MethodInfo _GetInputParametersMethod;
        private static System.Reflection.MethodInfo _GetOutputParametersMethod;

        static 복선_철도()
        {
            _subassemblyProxy = null;
            _DrawMethod = null;
            _GetLogicalNamesMethod = null;
            _GetInputParametersMethod = null;
            _GetOutputParametersMethod = null;
            // The proxy DLL sits beside this assembly, while the template is looked up beside the
            // host executable, and these two folders can differ.
            string assemblyDir = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
            string assemblyFileFullPath = System.IO.Path.Combine(assemblyDir, "2730cb207b974393ac1f21f9feb0c660_Proxy.dll");
            string templateFileDir = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath);
            string templateFileFullPath = System.IO.Path.Combine(templateFileDir, "ProxyDllTemplate.tpl");
            bool needToRecompile = false;
            if (!System.IO.File.Exists(assemblyFileFullPath))
                needToRecompile = true;
            else                    
            {
                if (System.IO.File.Exists(templateFileFullPath))
                {
                    DateTime assemblyDLLLastWriteTime = System.IO.File.GetLastWriteTime(assemblyFileFullPath);
                    DateTime templateFileLastWriteTime = System.IO.File.GetLastWriteTime(templateFileFullPath);

                    // A strict comparison: if the DLL was written at 10:00 and the template at
                    // 11:00, the DLL is rebuilt; with equal times the DLL is kept.
                    if (assemblyDLLLastWriteTime < templateFileLastWriteTime)
                        needToRecompile = true;
                }
                else
                {

                    // With a proxy already present but no template beside the host executable,
                    // the existing proxy is kept and loaded as is.
                    needToRecompile = false;
                }
            }
            if (needToRecompile)
            {
                string templateFileContent = System.IO.File.ReadAllText(templateFileFullPath);
                // Each placeholder is replaced wherever it occurs, so the generated proxy class
                // name, file name and version all come from these literals.
                string sourceCodes = templateFileContent.Replace("%SubassemblyClassName_Proxy%", "복선_철도");
                sourceCodes = sourceCodes.Replace("%XamlFileName_Proxy%", "2730cb207b974393ac1f21f9feb0c660");
                sourceCodes = sourceCodes.Replace("%Version_Proxy%", "13.3.854.0");

                // Bare file names, so the compiler resolves these references itself rather than
                // from a fixed folder.
                string wsrPath = @"System.Windows.Forms.dll";
                string moduleCSPath = @"Microsoft.CSharp.dll";
                string systemDLLPath = @"System.dll";
                string[] assembliesReferenced = new string[] { wsrPath, moduleCSPath, systemDLLPath };
                
                // The old DLL is removed first so that the compiler writes a fresh file at the
                // same path.
                if (System.IO.File.Exists(assemblyFileFullPath))
                    System.IO.File.Delete(assemblyFileFullPath);

                CompileCodes(sourceCodes, assembliesReferenced, assemblyFileFullPath);
            }
            InitializeMethods(assemblyFileFullPath);
        }

        private static void InitializeMethods(string dllFile)
        {
            // Any load or lookup failure propagates from the static constructor and surfaces as a
            // type initialization error carrying the original cause.
            try
            {
                System.Reflection.Assembly newAssembly = System.Reflection.Assembly.LoadFrom(dllFile);
                // Passing true makes a missing type throw instead of returning null. The proxy
                // type lives in a namespace other than this class's.
                Type subassemblyProxyType = newAssembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.복선_철도", true);
                _DrawMethod = subassemblyProxyType.GetMethod("Draw");
                _GetLogicalNamesMethod = subassemblyProxyType.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = subassemblyProxyType.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = subassemblyProxyType.GetMethod("GetOutputParameters");
                // Needs a public parameterless constructor on the proxy type.
                _subassemblyProxy = Activator.CreateInstance(subassemblyProxyType);

            }
            catch (Exception)
            {
                throw;
            }
        }

        private static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {
            // The third argument asks for debug information. The output goes to outputDLLPath
            // rather than staying only in memory.
            System.CodeDom.Compiler.CompilerParameters compilerParameters = new System.CodeDom.Compiler.CompilerParameters(assembliesReferenced, outputDLLPath, true);
            compilerParameters.GenerateExecutable = false;

            using (Microsoft.CSharp.CSharpCodeProvider csharpCodePrivoder = new Microsoft.CSharp.CSharpCodeProvider())
            {
                System.CodeDom.Compiler.CompilerResults compilerResults = csharpCodePrivoder.CompileAssemblyFromSource(compilerParameters, sourceCodes);
                // All compiler messages are joined, one per line, into the exception text, so the
                // caller sees every error at once.
                if (compilerResults.Errors.HasErrors)
                {
                    string errors = "";
                    foreach (System.CodeDom.Compiler.CompilerError error in compilerResults.Errors)
                        errors += Environment.NewLine + error.ToString();
                    throw new ApplicationException("Failed to compile assembly from source!" + errors);
                }
            }
        }

        /// <summary>
        /// Forwards with no arguments and discards any return value. An exception thrown inside the
        /// proxy arrives wrapped in a TargetInvocationException.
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
