using System;
using System.Windows.Forms;
using System.IO;
using System.Reflection;
using System.CodeDom.Compiler;
using Microsoft.CSharp;


namespace Subassembly
{
    /// <summary>
    /// Subassembly Proxy Code
    /// </summary>
    internal class PereuPortuar
    {
        static private object _subassemblyProxy = null;
        static private MethodInfo _DrawMethod = null;
        static private MethodInfo _GetLogicalNamesMethod = null;
        static private MethodInfo _GetInputParametersMethod = null;
        static private MethodInfo _GetOutputParametersMethod = null;
        
        static PereuPortuar()
        {
            // The unique name for this subassembly (same as the xaml file name)
            string uniqueName = "929bd9ede2a84c30a85e23497b97a9e7";            
            
            // Check and see if you need to compile the proxy assembly
            string proxyDllFile = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), uniqueName + "_Proxy.dll");
            // The template is looked up beside the host executable, while the proxy dll sits
            // beside this assembly; the two folders can differ.
            string proxyTemplateFile = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "ProxyDllTemplate.tpl");

            // The proxy is rebuilt when the dll is missing, or when the template exists and was
            // written after the dll; if the template is absent, an existing dll is kept as is.
            if (File.Exists(proxyDllFile) == false ||
                // If the source codes in the template file is updated, it needs to be recompiled
                (File.Exists(proxyTemplateFile) && File.GetLastWriteTime(proxyDllFile) < File.GetLastWriteTime(proxyTemplateFile)))
            {
                // Read the source codes from the template file.
                string sourceCodes = File.ReadAllText(proxyTemplateFile);
               
                // And replace the tags in the template file.
                sourceCodes = sourceCodes.Replace("%SubassemblyClassName_Proxy%", "PereuPortuar");
                sourceCodes = sourceCodes.Replace("%XamlFileName_Proxy%", uniqueName);              
                sourceCodes = sourceCodes.Replace("%Version_Proxy%", "13.4.38.0"); // The subassembly's version.              
                
                string[] assembliesReferenced = {"System.Windows.Forms.dll", "Microsoft.CSharp.dll", "System.dll"};
                               
                // Delete the old proxy assembly if it exists.
                if (File.Exists(proxyDllFile))
                {
                    // Deleting first means a failed compile leaves no dll at all, so the next load
                    // fails instead of picking up the stale build.
                    File.Delete(proxyDllFile);
                }
                
                // Now compile the proxy template and write to the disk.
                CompileCodes(sourceCodes, assembliesReferenced, proxyDllFile);
            }

            // Now load the proxy assembly and look up its methods
            InitializeMethods(proxyDllFile);
        }
        
        /// <summary>
        /// Load the proxy dll and look up the methods via reflection
        /// </summary>
        private static void InitializeMethods(string dllFile)
        {
            // Any load or lookup failure is rethrown, so the static constructor fails and the
            // type fails to initialize.
            try
            {
                Assembly proxyAssembly = Assembly.LoadFrom(dllFile);
                // The type name must match the namespace and class name that the template produces
                // after tag replacement; with throwOnError true a mismatch throws and is rethrown
                // below.
                Type proxyType = proxyAssembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.PereuPortuar", true);
                
                // GetMethod with only a name throws AmbiguousMatchException if the proxy type
                // overloads it, and returns null if the method is missing.
                _DrawMethod = proxyType.GetMethod("Draw");               
                _GetLogicalNamesMethod = proxyType.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = proxyType.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = proxyType.GetMethod("GetOutputParameters");
                
                // One proxy instance is shared by all PereuPortuar instances, because it is
                // created once in the static constructor.
                _subassemblyProxy = Activator.CreateInstance(proxyType);
            }
            catch (Exception)
            {
                throw;
            }
        }
        
        // Compile the source codes with the referenced assemblies
        private static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {
            // The third argument is true, so the compiled dll is kept on disk where
            // InitializeMethods loads it.
            CompilerParameters parameters = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
            parameters.GenerateExecutable = false;
            
            using (CSharpCodeProvider provider = new CSharpCodeProvider())
            {
                CompilerResults results = provider.CompileAssemblyFromSource(parameters, new string[] { sourceCodes });
                  
                if (results.Errors.HasErrors)
                {
                    // This throws out of the static constructor, so the type fails to initialize
                    // and every later use of PereuPortuar throws TypeInitializationException.
                    string errors = "";
                    foreach (CompilerError error in results.Errors)
                        errors += Environment.NewLine + error.ToString();
                    throw new ApplicationException("Failed to compile assembly from source!" + errors);
                }
            }
        }

        /// <summary>
        /// This code does nothing but call the Draw method from the Code stack (located in the runtime assembly)
        /// </summary>
        public void Draw()
        {
            // Draw is invoked with no arguments, so the proxy's Draw must take no parameters.
            _DrawMethod.Invoke(_subassemblyProxy, null);           
        }

        /// <summary>
        /// This code does nothing but call the GetLogicalNames method from the Code stack (located in the runtime assembly)
        /// </summary>
        public void GetLogicalNames()
        {
            _GetLogicalNamesMethod.Invoke(_subassemblyProxy, null);           
        }

        /// <summary>
        /// This code does nothing but call the GetOutputParameters method from the Code stack (located in the runtime assembly)
        /// </summary>
        public void GetOutputParameters()
        {
            _GetOutputParametersMethod.Invoke(_subassemblyProxy, null);           
        }

        /// <summary>
        /// This code does nothing but call the GetInputParameters method from the Code stack (located in the runtime assembly)
        /// </summary>
        public void GetInputParameters()
        {
            _GetInputParametersMethod.Invoke(_subassemblyProxy, null);           
        }

    }
}
