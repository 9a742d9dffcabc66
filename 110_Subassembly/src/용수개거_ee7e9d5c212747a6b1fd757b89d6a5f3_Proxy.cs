/*
 * Builds a helper assembly from a text template on first use of the class, then forwards four
 * parameterless calls to an object created from it by reflection. The static constructor
 * recompiles only when the DLL beside this assembly is missing, or is older than the template in
 * the application folder. Compiling fills the template's placeholders, deletes any old DLL and
 * writes a new one with the C# code provider. The method handles and the created object are
 * static, so every instance of the class drives the same single proxy object.
 */
namespace Subassembly
{
    using System;
    using System.IO;
    using System.Reflection;
    using System.CodeDom.Compiler;
    using System.Windows.Forms;
    
    class 용수개거
    {
/* Start of generated Proxy Wrapper */

        static object _subassemblyProxy = null;
        /// <summary>
        /// Each handle stays null until InitializeMethods runs, and GetMethod returns null for a
        /// name it cannot find; the matching wrapper call then throws a NullReferenceException.
        /// </summary>
        static MethodInfo _DrawMethod = null;
        static MethodInfo _GetLogicalNamesMethod = null;
        static MethodInfo _GetInputParametersMethod = null;
        static MethodInfo _GetOutputParametersMethod = null;

        /// <summary>
        /// This runs once per application domain, before the class is first used; any exception
        /// thrown here surfaces as a TypeInitializationException.
        /// </summary>
        static 용수개거()
        {
            _subassemblyProxy = null;
            _DrawMethod = null;
            _GetLogicalNamesMethod = null;
            _GetInputParametersMethod = null;
            _GetOutputParametersMethod = null;

            // Location of Proxy DLL
            string curDir = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            string dllFileName = Path.Combine(curDir, "ee7e9d5c212747a6b1fd757b89d6a5f3_Proxy.dll");

            // Proxy DLL template directory
            string applicationPath = Path.GetDirectoryName(Application.ExecutablePath);
            string templateFileName = Path.Combine(applicationPath, "ProxyDllTemplate.tpl");

            // Example: a DLL written at 10:00 and a template saved at 11:00 give true; with no
            // template present, the existing DLL is used however old it is.
            bool needCompile = false;

            bool dllExists = System.IO.File.Exists(dllFileName);
            if (!dllExists)
                needCompile = true;
            else
            {
                bool tmplExists = System.IO.File.Exists(templateFileName);
                if (tmplExists)
                {
                    DateTime lastTimeDll       = System.IO.File.GetLastWriteTime(dllFileName);
                    DateTime lastTimeTemplate  = System.IO.File.GetLastWriteTime(templateFileName);
                    if (lastTimeDll < lastTimeTemplate)
                        needCompile = true;
                }
                else
                {
                    // No template file. Use the existing proxy DLL.
                    needCompile = false;
                }
            }

            // If neither the DLL nor the template exists, this branch is taken and reading the
            // missing template throws.
            if (needCompile)
            {
                string proxyCodeSource = File.ReadAllText(templateFileName);
                // Replace substitutes every occurrence of each placeholder, so the generated type
                // name matches the one InitializeMethods later looks up.
                proxyCodeSource = proxyCodeSource.Replace("%SubassemblyClassName_Proxy%", "용수개거");
                proxyCodeSource = proxyCodeSource.Replace("%XamlFileName_Proxy%", "ee7e9d5c212747a6b1fd757b89d6a5f3");
                proxyCodeSource = proxyCodeSource.Replace("%Version_Proxy%", "13.2.890.0");

                var assemblyFile1 = "System.Windows.Forms.dll";
                var assemblyFile2 = "Microsoft.CSharp.dll";
                var assemblyFile3 = "System.dll";
                string[] refAssembliesPaths = new string[] { assemblyFile1, assemblyFile2, assemblyFile3 };

                // delete old Proxy DLL
                if (System.IO.File.Exists(dllFileName))
                    System.IO.File.Delete(dllFileName);

                // compile the proxy DLL
                CompileCodes(proxyCodeSource, refAssembliesPaths, dllFileName);
            }

            InitializeMethods(dllFileName);
        }
        
        static void InitializeMethods(string dllFile)
        {
            try
            {
                Assembly proxyDllAssembly = Assembly.LoadFrom(dllFile);

                // Passing true makes GetType throw when the type is absent, instead of returning
                // null.
                Type subassemblyType = proxyDllAssembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.용수개거", true);

                _DrawMethod = subassemblyType.GetMethod("Draw");
                _GetLogicalNamesMethod = subassemblyType.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = subassemblyType.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = subassemblyType.GetMethod("GetOutputParameters");

                // CreateInstance needs a public parameterless constructor on the proxy type.
                _subassemblyProxy = Activator.CreateInstance(subassemblyType);
            }
            catch(Exception)
            {
                throw;
            }
        }

        static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {
            // The third argument asks the compiler to include debug information;
            // GenerateExecutable false makes the output a library.
            var compileParams = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
            compileParams.GenerateExecutable = false;

            using (Microsoft.CSharp.CSharpCodeProvider codeProvider = new Microsoft.CSharp.CSharpCodeProvider())
            {
                CompilerResults results = codeProvider.CompileAssemblyFromSource(compileParams, sourceCodes);
                if (results.Errors.HasErrors)
                {
                    string errors = "";
                    // Every reported diagnostic, warnings included, is appended on its own line to
                    // the exception message.
                    foreach (CompilerError error in results.Errors)
                        errors += Environment.NewLine + error.ToString();
                    throw new ApplicationException("Failed to compile assembly from source!" + errors);
                }
            }
        }

        /// <summary>
        /// The invoked method's return value is discarded, and any exception it throws reaches the
        /// caller wrapped in a TargetInvocationException.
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


/* End of generated Proxy Wrapper */
    }
}
