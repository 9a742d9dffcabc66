/*
 * Builds, caches and loads a proxy assembly from a source template, then forwards four
 * parameterless calls to one reflected instance of the compiled type. The static constructor first
 * settles where the DLL and template live and whether to regenerate. Regenerating fills in three
 * placeholders, deletes the old DLL and compiles a new one. `InitializeMethods` then loads the
 * DLL, looks up the methods and creates the instance. All wrapper instances share this static
 * state, which is set up once when the class is first used.
 */
using System;
using System.CodeDom.Compiler;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.CSharp;

namespace Subassembly
{
    internal class 주행차로_콘크리트
    {
        private static object _subassemblyProxy;
        private static MethodInfo _DrawMethod;
        private static MethodInfo _GetLogicalNamesMethod;
        private static MethodInfo _GetInputParametersMethod;
        private static MethodInfo _GetOutputParametersMethod;
        
        static 주행차로_콘크리트()
        {
            _subassemblyProxy = null;
            _DrawMethod = null;
            _GetLogicalNamesMethod = null;
            _GetInputParametersMethod = null;
            _GetOutputParametersMethod = null;

            // The DLL is cached beside this assembly, while the template is read from beside the
            // host executable, so the two paths can point to different folders.
            var executingPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            var proxyDLLPath = Path.Combine(executingPath, "2872f20a5f71418cb2a90993df068f9a_Proxy.dll");

            var appPath = Path.GetDirectoryName(Application.ExecutablePath);
            var templateProxyDLLPath = Path.Combine(appPath, @"ProxyDllTemplate.tpl");

            bool needReGenerateDLL = false;
            // If the DLL is missing and the template is missing too, `ReadAllText` below throws
            // and the class cannot finish initializing.
            if(!File.Exists(proxyDLLPath))
            {
                needReGenerateDLL = true;
            }
            else
            {
                if(File.Exists(templateProxyDLLPath))
                {
                    DateTime writeTimeProxyDLLPath = File.GetLastWriteTime(proxyDLLPath);
                    DateTime writeTimeTemplate = File.GetLastWriteTime(templateProxyDLLPath);
                    // Regeneration only happens when the template is newer. For example, a DLL
                    // written at 10:00 and a template saved at 11:00 trigger a rebuild, but equal
                    // times do not.
                    if(writeTimeProxyDLLPath < writeTimeTemplate)
                        needReGenerateDLL = true;
                }
                else
                {
                    // An existing DLL with no template beside the host executable is loaded as is.
                    needReGenerateDLL = false;
                }
            }

            if(needReGenerateDLL)
            {
                var templateCodes = File.ReadAllText(templateProxyDLLPath);
                var codes = templateCodes.Replace(@"%SubassemblyClassName_Proxy%", "주행차로_콘크리트");
                codes = codes.Replace(@"%XamlFileName_Proxy%", "2872f20a5f71418cb2a90993df068f9a");
                codes = codes.Replace(@"%Version_Proxy%", "13.2.890.0");

                var assemblyWindows = "System.Windows.Forms.dll";
                var assemblyCsharp = "Microsoft.CSharp.dll";
                var assemblySystem = "System.dll";
                var assembliesReferencedArray = new string[] { assemblyWindows, assemblyCsharp, assemblySystem };
                // The old DLL is removed before compiling, so a failed compile leaves no DLL
                // behind and a later start sees it as missing and retries.
                if(File.Exists(proxyDLLPath))
                    File.Delete(proxyDLLPath);
                CompileCodes(codes, assembliesReferencedArray, proxyDLLPath);
            }

            InitializeMethods(proxyDLLPath);
        }

        private static void InitializeMethods(string dllFile)
        {
            try
            {
                var asm = Assembly.LoadFrom(dllFile);
                // The type name must match the class name substituted into the template; a
                // mismatch throws, which the catch below passes on.
                var subassemblyType = asm.GetType("Autodesk.SubassemblyComposer.CivilRuntime.주행차로_콘크리트", true);
                // `GetMethod` returns null when the compiled type has no public method of that
                // name. The matching wrapper then fails only when it is called.
                _DrawMethod = subassemblyType.GetMethod("Draw");
                _GetLogicalNamesMethod = subassemblyType.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = subassemblyType.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = subassemblyType.GetMethod("GetOutputParameters");
                _subassemblyProxy = Activator.CreateInstance(subassemblyType);
            }
            catch (Exception)
            {
                throw;
            }
        }
        
        private static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {
            // The third argument asks for debug information. Because `GenerateInMemory` is left at
            // its default, the assembly is written to `outputDLLPath`.
            var param = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
            param.GenerateExecutable = false;
            using (var provider = new CSharpCodeProvider())
            {
                var result = provider.CompileAssemblyFromSource(param, sourceCodes);
                // Only errors stop the build; warnings are ignored. Every error is appended to the
                // message on its own line.
                if (result.Errors.HasErrors)
                {
                    var message = "Failed to compile assembly from source!";
                    foreach (CompilerError error in result.Errors)
                        message += Environment.NewLine + error.ToString();
                    throw new ApplicationException(message);
                }
            }
        }
        
        /// <summary>
        /// Each wrapper passes no arguments, drops any return value, and works on the single shared
        /// instance. An exception thrown inside the proxy reaches the caller wrapped by `Invoke`.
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
