namespace Subassembly
{
    internal class V형측구
    {
        static object _subassemblyProxy = null;
        static System.Reflection.MethodInfo _DrawMethod = null;
        static System.Reflection.MethodInfo _GetLogicalNamesMethod = null;
        static System.Reflection.MethodInfo _GetInputParametersMethod = null;
        static System.Reflection.MethodInfo _GetOutputParametersMethod = null;

        /// <summary>
        /// Runs once per process, on first use of this type. It ends with the proxy either loaded
        /// or, when loading fails, the type failing to initialize.
        /// </summary>
        static V형측구()
        {
            var directoryName = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
            var dllFile = System.IO.Path.Combine(directoryName, "30c2dd0f2e84436c96f545a74b28c186_Proxy.dll");

            var installationLocation = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath);
            var templateFile = System.IO.Path.Combine(installationLocation, "ProxyDllTemplate.tpl");
            bool regenerateProxyDll = false;
            if (!System.IO.File.Exists(dllFile))
                regenerateProxyDll = true;
            else if (System.IO.File.Exists(templateFile))
            {
                var dllFileTime = System.IO.File.GetLastWriteTime(dllFile);
                var templateFileTime = System.IO.File.GetLastWriteTime(templateFile);

                // Check if the template file is newer than the proxy dll; if so, regenerate the proxy dll.
                if (dllFileTime < templateFileTime)
                    regenerateProxyDll = true;
            }
            // If we don't have a template file, we can't regenerate the proxy dll; load the existing one.
            else
                regenerateProxyDll = false;

            // Compilation runs only when the proxy file is missing or older than the template;
            // otherwise the file already on disk is loaded as it stands.
            if (regenerateProxyDll)
            {
                string sourceCodes = System.IO.File.ReadAllText(templateFile);
                // The placeholder names must match the tokens in the template exactly; any token
                // not replaced stays in the source and will likely fail compilation.
                var updatedSource = sourceCodes.Replace("%SubassemblyClassName_Proxy%", "V형측구");
                updatedSource = updatedSource.Replace("%XamlFileName_Proxy%", "30c2dd0f2e84436c96f545a74b28c186");
                updatedSource = updatedSource.Replace("%Version_Proxy%", "13.2.890.0");
                var assembliesReferenced = new string[] { "System.Windows.Forms.dll", "Microsoft.CSharp.dll", "System.dll" };
                // Delete the old proxy dll so we don't have more than one in the same directory at a time. 
                if (System.IO.File.Exists(dllFile))
                    System.IO.File.Delete(dllFile);
                // An exception thrown here escapes the static constructor, so the type cannot be
                // used again for the rest of the process.
                CompileCodes(updatedSource, assembliesReferenced, dllFile);
            }

            // Now the proxy is saved in the same folder as this assembly.  Load the proxy dll.
            InitializeMethods(dllFile);
        }

        static void InitializeMethods(string dllFile)
        {
            // Any load failure is rethrown, so the type fails to initialize here rather than
            // later calls failing when invoked.
            try
            {
                var assembly = System.Reflection.Assembly.LoadFrom(dllFile);
                // Passing true makes a missing type throw, which the catch below rethrows.
                var classType = assembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.V형측구", true);

                _DrawMethod = classType.GetMethod("Draw");
                _GetLogicalNamesMethod = classType.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = classType.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = classType.GetMethod("GetOutputParameters");
                _subassemblyProxy = System.Activator.CreateInstance(classType);
            }
            catch (System.Exception)
            {
                throw;
            }
        }

        static void CompileCodes(
            string sourceCodes,
            string[] assembliesReferenced,
            string outputDLLPath)
        {
            // Configure parameters
            var parameters = new System.CodeDom.Compiler.CompilerParameters(assembliesReferenced, outputDLLPath, true);
            // Already false from the constructor's third argument; setting it again keeps the
            // output a DLL.
            parameters.GenerateExecutable = false;

            // Compile
            using (var provider = new Microsoft.CSharp.CSharpCodeProvider())
            {
                var compileResult = provider.CompileAssemblyFromSource(parameters, sourceCodes);

                // Check for compilation errors
                if (compileResult.Errors.HasErrors)
                {
                    string errors = "";
                    foreach (System.CodeDom.Compiler.CompilerError error in compileResult.Errors)
                        errors += System.Environment.NewLine + error.ToString();
                    throw new System.ApplicationException("Failed to compile assembly from source!" + errors);
                }
            }
        }

        public void Draw()
        {
            // The proxy method is called with no arguments and its return value is discarded, so
            // this only works when the proxy's Draw takes no parameters.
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
