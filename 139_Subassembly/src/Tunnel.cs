using System;
using System.IO;
using System.Reflection;

namespace Subassembly
{
    /// <summary>
    /// Class that provides methods and properties for implementing managed subassemblies
    /// by forwarding calls to a proxy assembly that is compiled at runtime.
    /// </summary>
    internal class Tunnel
    {
        /// <summary>
        /// Initializes the <see cref="Tunnel"/> class.
        /// </summary>
        static Tunnel()
        {
            // Initialize our methods
            _subassemblyProxy = null;
            // These are already null by default; the assignments only make the starting state
            // explicit.
            _DrawMethod = null;
            _GetLogicalNamesMethod = null;
            _GetInputParametersMethod = null;
            _GetOutputParametersMethod = null;

            // Get the folder where the current assembly is located
            string assemblyFolderPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);

            // Get the proxy file path for the current subassembly
            string proxyDLLPath = System.IO.Path.Combine(assemblyFolderPath, "560d17eaa44f4474a119538ef85ca0ce" + "_Proxy.dll");

            // Get the folder path where the host executable is located
            string templateFolderPath = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath);

            // Get the proxy code template path
            string templateCodeFilePath = System.IO.Path.Combine(templateFolderPath, "ProxyDllTemplate.tpl");

            // Stays false when both files exist and the proxy is at least as new as the template,
            // in which case the existing DLL is loaded as is.
            bool needToRebuildProxy = false;

            // When the proxy exists but the template does not, the existing proxy is loaded
            // without a rebuild.
            if (System.IO.File.Exists(proxyDLLPath))
            {
                if (System.IO.File.Exists(templateCodeFilePath))
                {
                    // Only write times are compared, so a proxy newer than the template is kept
                    // even if it was built with different token values or references.
                    System.DateTime proxyDLLLastWriteTime = File.GetLastWriteTime(proxyDLLPath);
                    System.DateTime templateLastWriteTime = File.GetLastWriteTime(templateCodeFilePath);

                    // Rebuild the proxy if it is older than the template
                    if (proxyDLLLastWriteTime < templateLastWriteTime)
                        needToRebuildProxy = true;
                }
                else
                {
                    // Without the template file we won't be able to rebuild the proxy dll, so just use whatever one is there
                    needToRebuildProxy = false;
                }
            }
            else
            {
                // With no proxy, a rebuild is forced; ReadAllText below throws if the template is
                // also missing, which surfaces as a TypeInitializationException on first use of
                // Tunnel.
                needToRebuildProxy = true;
            }

            if (needToRebuildProxy)
            {
                // Get the contents of the proxy code template
                string proxyCode = System.IO.File.ReadAllText(templateCodeFilePath);

                // Replace the tokens with the right values for this subassembly
                proxyCode = proxyCode.Replace("%SubassemblyClassName_Proxy%", "Tunnel");
                // The same identifier names the proxy file, so the compiled DLL and the path it is
                // loaded from stay in step only while both strings match.
                proxyCode = proxyCode.Replace("%XamlFileName_Proxy%", "560d17eaa44f4474a119538ef85ca0ce");
                // Changing this value alone does not trigger a rebuild, because staleness is
                // decided by file times rather than by version.
                proxyCode = proxyCode.Replace("%Version_Proxy%", "13.4.1352.0");

                // The references the DLL will need when it's compiled
                string reference1 = "System.Windows.Forms.dll";
                // These are bare file names, so the compiler resolves them from its default search
                // locations rather than from this assembly's folder.
                string reference2 = "Microsoft.CSharp.dll";
                string reference3 = "System.dll";
                string[] referenceArray = new string[] { reference1, reference2, reference3 };

                // The old proxy is deleted before compiling, so a failed compile leaves no DLL
                // behind and the next type load attempts the rebuild again.
                if (System.IO.File.Exists(proxyDLLPath))
                    System.IO.File.Delete(proxyDLLPath);

                // Compile the proxy code and save it to the path
                CompileCodes(proxyCode, referenceArray, proxyDLLPath);
            }

            // Load up the proxy class from the DLL
            InitializeMethods(proxyDLLPath);
        }

        // Initializes the class and creates methods from the proxy DLL
        //
        /// <summary>
        /// Initializes the methods.
        /// </summary>
        /// <param name="dllFile">The DLL file.</param>
        private static void InitializeMethods(string dllFile)
        {
            // Any failure to load, resolve or instantiate is rethrown, so it surfaces as a
            // TypeInitializationException carrying the load error on first use of Tunnel.
            try
            {
                // Load up the DLL
                Assembly assembly = Assembly.LoadFrom(dllFile);

                // Passing true for throwOnError makes a missing type throw here, which the catch
                // below rethrows.
                Type rootClass = assembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.Tunnel",true);

                // GetMethod returns null for a missing or overloaded name without throwing, so a
                // template lacking one of these methods only fails when that wrapper is called.
                _DrawMethod = rootClass.GetMethod("Draw");
                _GetLogicalNamesMethod = rootClass.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = rootClass.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = rootClass.GetMethod("GetOutputParameters");

                // Create a proxy instance that we can invoke
                _subassemblyProxy = Activator.CreateInstance(rootClass);
            }
            catch( Exception)
            {
                throw;
            }
        }

        // Compiles a string of code with the references given and saves the dll to the location
        // specified in the 'outputDLLPath' parameter
        //
        /// <summary>
        /// Compiles the codes.
        /// </summary>
        /// <param name="sourceCodes">The source codes.</param>
        /// <param name="assembliesReferenced">The assemblies referenced.</param>
        /// <param name="outputDLLPath">The output DLL path.</param>
        /// <exception cref="System.ApplicationException">The source code could not be compiled.</exception>
        private static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {
            // The third argument asks for an in-memory assembly, but the output path is still set,
            // so the DLL is also written to outputDLLPath for the later LoadFrom.
            System.CodeDom.Compiler.CompilerParameters parameters = new System.CodeDom.Compiler.CompilerParameters(assembliesReferenced, outputDLLPath, true);
            parameters.GenerateExecutable = false;

            using (Microsoft.CSharp.CSharpCodeProvider compiler = new Microsoft.CSharp.CSharpCodeProvider())
            {
                // Perform the compile and turn the result into an assembly

                System.CodeDom.Compiler.CompilerResults compilerResult = compiler.CompileAssemblyFromSource(parameters,
                    new string[] { sourceCodes });

                // Throw an exception if any errors in the code
                if (compilerResult.Errors.HasErrors)
                {
                    // CompilerErrorCollection does not override ToString, so each compiler error
                    // is appended to the message individually.
                    string errors = "";
                    foreach (System.CodeDom.Compiler.CompilerError error in compilerResult.Errors)
                        errors += Environment.NewLine + error.ToString();
                    throw new ApplicationException("Failed to compile assembly from source!" + errors);
                }

            } // END: using (Microsoft.CSharp.CSharpCodeProvider compiler = new Microsoft.CSharp.CSharpCodeProvider())
        }

        /// <summary>
        /// Static object that will hold the subassembly constructed from the proxy dll.
        /// </summary>
        private static object _subassemblyProxy;

        /// <summary>
        /// Static <see cref="System.Reflection.MethodInfo"/> that will be used to call a method named Draw.
        /// </summary>
        private static MethodInfo _DrawMethod;

        /// <summary>
        /// Static <see cref="System.Reflection.MethodInfo"/> that will be used to call a method named GetLogicalNames.
        /// </summary>
        private static MethodInfo _GetLogicalNamesMethod;

        /// <summary>
        /// Static <see cref="System.Reflection.MethodInfo"/> that will be used to call a method named GetInputParameters.
        /// </summary>
        private static MethodInfo _GetInputParametersMethod;

        /// <summary>
        /// Static <see cref="System.Reflection.MethodInfo"/> that will be used to call a method named GetOutputParameters.
        /// </summary>
        private static MethodInfo _GetOutputParametersMethod;

        // The Draw entry point for the subassembly.
        //
        /// <summary>
        /// Draw method to create 3D solids and other civil objects in the model.
        /// </summary>
        public void Draw()
        {
            // Every instance shares the one static proxy object, so all Tunnel instances forward
            // to the same underlying subassembly.
            _DrawMethod.Invoke(_subassemblyProxy, null);
        }


        // The GetLogicalNames entry point for the subassembly.
        //
        /// <summary>
        /// Method to provide the possible logical names the subassembly will assign when added to a corridor.
        /// </summary>
        public void GetLogicalNames()
        {
            _GetLogicalNamesMethod.Invoke(_subassemblyProxy, null);
        }

        // The GetOutputParameters entry point for the subassembly.
        //
        /// <summary>
        /// Method to provide the possible output parameters of the corridor.
        /// </summary>
        public void GetOutputParameters()
        {
            _GetOutputParametersMethod.Invoke(_subassemblyProxy, null);
        }

        /// <summary>
        /// Method to provide the names of the input parameter to expect from the calling corridor.
        /// </summary>
        public void GetInputParameters()
        {            
            _GetInputParametersMethod.Invoke(_subassemblyProxy, null);            
        }
    }
}
