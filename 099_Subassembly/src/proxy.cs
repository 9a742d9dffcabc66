/*
 * Builds a helper DLL at run time and forwards calls to an object inside it. The static
 * constructor runs once. It compiles the DLL from a template in the host executable's folder when
 * the DLL next to this assembly is missing or older than the template. It then loads the DLL and
 * caches one shared proxy instance along with four of its methods. Every instance of this class
 * forwards its calls by reflection to that same static proxy object.
 */
using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;

namespace Subassembly
{
    class 길어깨7_보차도경계석_보도2
    {
        static object _subassemblyProxy;
        static MethodInfo _DrawMethod;
        static MethodInfo _GetLogicalNamesMethod;
        static MethodInfo _GetInputParametersMethod;
        static MethodInfo _GetOutputParametersMethod;

        /// <summary>
        /// An exception thrown here makes the type unusable for the rest of the process, because it
        /// surfaces as a TypeInitializationException on first use.
        /// </summary>
        static 길어깨7_보차도경계석_보도2()
        {
            _subassemblyProxy = null;
            _DrawMethod = null;
            _GetLogicalNamesMethod = null;
            _GetInputParametersMethod = null;
            _GetOutputParametersMethod = null;

            string thisFolder = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            string dllPath = Path.Combine(thisFolder, "86f8d2064de543caaaec4c8688dfae7e_Proxy.dll");

            string hostFolder = Path.GetDirectoryName(Application.ExecutablePath);
            string templateFilePath = Path.Combine(hostFolder, "ProxyDllTemplate.tpl");

            // Whether compile the subassembly codes to obtain the proxy dll file.
            bool shouldCompilingSource = false;
            // A missing DLL requires the template to exist, since compiling reads it without
            // checking.
            if (!File.Exists(dllPath))
            {
                shouldCompilingSource = true;
            }
            else
            {
                // Compilation is triggered only when the template is newer than the DLL; an equal
                // or older template keeps the existing library.
                if (File.Exists(templateFilePath))
                {
                    DateTime dllTime = File.GetLastWriteTime(dllPath);
                    DateTime tplTime = File.GetLastWriteTime(templateFilePath);
                
                    // Compile the *.cs file to generate new dll file, when template file updated or dll file deleted.
                    if (dllTime < tplTime)
                    {
                        shouldCompilingSource = true;
                    }
                }
                else
                {
                    // When the library exists but no template is found, the existing library is
                    // loaded as is.
                    shouldCompilingSource = false;
                }
            }

            if (shouldCompilingSource)
            {
                string templateSource = File.ReadAllText(templateFilePath);
                // Replace substitutes every occurrence of each placeholder, so the template may
                // use each placeholder more than once.
                string classSource = templateSource.Replace("%SubassemblyClassName_Proxy%", @"길어깨7_보차도경계석_보도2");
                classSource = classSource.Replace("%XamlFileName_Proxy%", @"86f8d2064de543caaaec4c8688dfae7e");
                classSource = classSource.Replace("%Version_Proxy%", @"13.2.890.0");

                string refAssem1 = "System.Windows.Forms.dll";
                string refAssem2 = "Microsoft.CSharp.dll";
                string refAssem3 = "System.dll";
                // These names are passed to the compiler as the assemblies the generated source
                // may reference.
                string[] refAssembliesReferenced = { refAssem1, refAssem2, refAssem3 };

                // Remove the dll file if exists
                if (File.Exists(dllPath))
                {
                    File.Delete(dllPath);
                }

                CompileCodes(classSource, refAssembliesReferenced, dllPath);
            }

            // Loading runs whether or not compilation happened, so this step depends on a DLL
            // being present at this path.
            InitializeMethods(dllPath);
        }

        static void InitializeMethods(string dllFile)
        {
            try
            {
                Assembly proxyDLL = Assembly.LoadFrom(dllFile);
                // Passing true makes GetType throw when the type is missing; the catch below
                // rethrows it.
                Type proxySubassemblyType = proxyDLL.GetType(@"Autodesk.SubassemblyComposer.CivilRuntime.길어깨7_보차도경계석_보도2", true);
                // GetMethod looks each method up by name alone, so the proxy type must declare
                // exactly one public method under each name.
                _DrawMethod = proxySubassemblyType.GetMethod("Draw");
                _GetLogicalNamesMethod = proxySubassemblyType.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = proxySubassemblyType.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = proxySubassemblyType.GetMethod("GetOutputParameters");
                // A single proxy instance is created here and shared by every wrapper instance;
                // this requires an accessible parameterless constructor.
                _subassemblyProxy = Activator.CreateInstance(proxySubassemblyType);
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Compiling the source codes into a dll file.
        /// </summary>
        static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {
            // The third argument asks for debug information, and with GenerateExecutable set to
            // false the output is a library.
            System.CodeDom.Compiler.CompilerParameters cp = new System.CodeDom.Compiler.CompilerParameters(assembliesReferenced, outputDLLPath, true);
            cp.GenerateExecutable = false;

            Microsoft.CSharp.CSharpCodeProvider provider = new Microsoft.CSharp.CSharpCodeProvider();
            try
            {
                System.CodeDom.Compiler.CompilerResults cr = provider.CompileAssemblyFromSource(cp, sourceCodes);
                // Only errors fail the build; a compile that produces only warnings still leaves a
                // DLL to load.
                if (cr.Errors.HasErrors)
                {
                    string errors = "";
                    // Each compiler error is appended on its own line, so the exception message
                    // lists all of them.
                    foreach (System.CodeDom.Compiler.CompilerError error in cr.Errors)
                        errors += Environment.NewLine + error.ToString();
                    throw new ApplicationException("Failed to compile assembly from source!" + errors);
                }
            }
            finally
            {
                // The finally block disposes the provider even when the compile throws.
                if (provider != null)
                    provider.Dispose();
            }
        }

        public void Draw()
        {
            // Null arguments mean the proxy's methods must take no parameters, and any return
            // value is discarded.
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
