namespace Subassembly {
    using System;
    using System.Reflection;
    using System.CodeDom.Compiler;
    using Microsoft.CSharp;
    using System.Windows.Forms;
    using System.IO;
    
    /// <summary>
    /// All state is static and built once per process by the static constructor; instances only
    /// forward calls to the shared proxy.
    /// </summary>
    internal class CaniveauTypeCC1 {
        
        private static object _subassemblyProxy;
        
        private static MethodInfo _DrawMethod;
        
        private static MethodInfo _GetLogicalNamesMethod;
        
        private static MethodInfo _GetInputParametersMethod;
        
        private static MethodInfo _GetOutputParametersMethod;
        
        static CaniveauTypeCC1() {
            _subassemblyProxy = null;
            _DrawMethod = null;
            _GetLogicalNamesMethod = null;
            _GetInputParametersMethod = null;
            _GetOutputParametersMethod = null;
            // Specify the file name and path of the DLL we will be compiling the codes to, then we just need to load the assembly when subassemblies are fired.
            string dir = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            string dllFile = Path.Combine(dir, "632f4fa1b5574460aa34081fea46a609_Proxy.dll");
            // Specify the path of the subassembly source code template.
            string dir2 = Path.GetDirectoryName(Application.ExecutablePath);
            string templateFile = Path.Combine(dir2, "ProxyDllTemplate.tpl");
            // Determine if we need to compile the codes again
            bool needCompile = false;
            // Compile only if the proxy dll doesn't exist or older than the template file
            if (!(File.Exists(dllFile))) {
                needCompile = true;
            }
            else if (File.Exists(templateFile)) {
                DateTime dllModifiedDate = File.GetLastWriteTime(dllFile);
                DateTime codeModifiedDate = File.GetLastWriteTime(templateFile);
                if ((dllModifiedDate < codeModifiedDate)) {
                    needCompile = true;
                }
            }
            else {
                // When the proxy DLL exists but the template is missing, the existing DLL is
                // loaded as it is, without recompiling.
                InitializeMethods(dllFile);
                return;
            }
            if (needCompile) {
                // Read contents of subassembly source code template and replace the names.
                string sourceCodes = File.ReadAllText(templateFile);
                // These placeholders must match the template text exactly; an unmatched
                // placeholder stays in the source and usually breaks compilation.
                sourceCodes = sourceCodes.Replace("%SubassemblyClassName_Proxy%", "CaniveauTypeCC1");
                sourceCodes = sourceCodes.Replace("%XamlFileName_Proxy%", "632f4fa1b5574460aa34081fea46a609");
                sourceCodes = sourceCodes.Replace("%Version_Proxy%", "10.5.503.0");
                // Set the referenced assemblies, most subassemblies will only need the DLLs specified in the following array for compiling.
                string[] assembliesReferenced = new string[] {
                        "System.Windows.Forms.dll",
                        "Microsoft.CSharp.dll",
                        "System.dll"};
                // The old DLL is deleted before compiling, so a failed compile leaves no DLL and
                // the next load attempt compiles again.
                if (File.Exists(dllFile)) {
                        File.Delete(dllFile);
                }
                CompileCodes(sourceCodes, assembliesReferenced, dllFile);
            }
            InitializeMethods(dllFile);
        }
        
        private static void InitializeMethods(string dllFile) {
            try {
                // LoadFrom locks the file while the process runs, so the delete-and-recompile step
                // can only succeed in a later session.
                Assembly asm = Assembly.LoadFrom(dllFile);
                // Passing true makes a missing type throw here, and the catch then passes the
                // error on out of the static constructor.
                System.Type subassemblyProxyType = asm.GetType("Autodesk.SubassemblyComposer.CivilRuntime.CaniveauTypeCC1", true);
                _DrawMethod = subassemblyProxyType.GetMethod("Draw");
                _GetLogicalNamesMethod = subassemblyProxyType.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = subassemblyProxyType.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = subassemblyProxyType.GetMethod("GetOutputParameters");
                // The proxy instance that we will be firing its methods.
                _subassemblyProxy = Activator.CreateInstance(subassemblyProxyType);
            }
            catch (System.Exception ) {
                throw;
            }
        }
        
        private static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath) {
            // Configure compilation parameters.
            CompilerParameters compilerParms = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
            compilerParms.GenerateExecutable = false;
            // Invoke compilation.
            using (CSharpCodeProvider provider = new CSharpCodeProvider()) {
                CompilerResults result = provider.CompileAssemblyFromSource(compilerParms, sourceCodes);
                if (result.Errors.HasErrors) {
                    // This exception escapes the static constructor, so the type becomes unusable
                    // for the rest of the process.
                    string errors = "";
                    foreach (CompilerError error in result.Errors)
                        errors += Environment.NewLine + error.ToString();
                    throw new System.ApplicationException(("Failed to compile assembly from source!" + errors));
                }
            }
        }
        
        /// <summary>
        /// Each wrapper passes no arguments, so the proxy methods must take no parameters or Invoke
        /// throws.
        /// </summary>
        public void Draw() {
            _DrawMethod.Invoke(_subassemblyProxy, null);
        }
        
        public void GetLogicalNames() {
            _GetLogicalNamesMethod.Invoke(_subassemblyProxy, null);
        }
        
        public void GetOutputParameters() {
            _GetOutputParametersMethod.Invoke(_subassemblyProxy, null);
        }
        
        public void GetInputParameters() {
            _GetInputParametersMethod.Invoke(_subassemblyProxy, null);
        }
    }
}
