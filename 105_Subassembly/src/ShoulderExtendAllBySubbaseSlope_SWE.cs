using System;
using System.IO;
using System.Reflection;
using System.CodeDom;
using Microsoft.CSharp;
using System.CodeDom.Compiler;
using System.Windows.Forms;
namespace Subassembly
{
    /// <summary>
    /// All proxy state is static and set once by the static constructor; every instance forwards to
    /// the same shared proxy object.
    /// </summary>
    internal class ShoulderExtendAllBySubbaseSlope_SWE
    {
        static private object _subassemblyProxy=null;
        static private MethodInfo _DrawMethod = null;
        static private MethodInfo _GetLogicalNamesMethod = null;
        static private MethodInfo _GetInputParametersMethod = null;
        static private MethodInfo _GetOutputParametersMethod = null;
        static ShoulderExtendAllBySubbaseSlope_SWE ()
        {
            //Get dll file path
            string folder = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
            string dllFile = Path.Combine(folder, "e472e10dd6db49e69ab0da974a676599_Proxy.dll");

            //Get tempalte file
            string exeFolder = Path.GetDirectoryName(Application.ExecutablePath);
            string templateFile = Path.Combine(exeFolder, "ProxyDllTemplate.tpl");

            //Check if dll does not exists or update to date
            bool createDLLFile = false;
            if (!File.Exists(dllFile))
            {
                createDLLFile = true;
            }
            else if (File.Exists(templateFile))
            {
                DateTime dllWriteTime = File.GetLastWriteTime(dllFile);
                DateTime templateWriteTime = File.GetLastWriteTime(templateFile);
                // Only a strictly newer template triggers a rebuild; equal write times keep the
                // cached library.
                if (dllWriteTime < templateWriteTime)
                    createDLLFile = true;
            }
            else
            {
                // With the cached library present but no template, the cached library is loaded
                // as it is.
                createDLLFile = false;
            }
            
            if (createDLLFile)
            {
                //Generate propxy dll from template
                string sourceCodes = File.ReadAllText(templateFile);
                // The literal placeholder tokens in the template must match these strings exactly,
                // or the generated source keeps the tokens unreplaced.
                sourceCodes = sourceCodes.Replace("%SubassemblyClassName_Proxy%", "ShoulderExtendAllBySubbaseSlope_SWE");
                sourceCodes = sourceCodes.Replace("%XamlFileName_Proxy%", "e472e10dd6db49e69ab0da974a676599");
                sourceCodes = sourceCodes.Replace("%Version_Proxy%","13.2.707.0");
                string sourceWindowsForms = "System.Windows.Forms.dll";
                string sourceCSharp = "Microsoft.CSharp.dll";
                string sourceSystem = "System.dll";
                string[] assembliesReferenced= {sourceWindowsForms, sourceCSharp, sourceSystem};

                // We need to compile the proxy assembly if it does not exist
                // or the template is newer than the cached proxy assembly.
                // An existing cached proxy assembly is deleted before the new one is generated.
                if(File.Exists(dllFile))
                    File.Delete(dllFile);

                //Now, we compile the source and write the compiled proxy dll file to disk
                CompileCodes(sourceCodes, assembliesReferenced, dllFile);
            }

            //Initialize the method after we've created the new proxy dll.
            InitializeMethods(dllFile);

        }

        static private void InitializeMethods(string dllFile)
        {
            // Any load, lookup or construction failure is rethrown, so the type fails to
            // initialize with the original cause rather than at a later invocation.
            try
            {
                Assembly assembly = Assembly.LoadFrom(dllFile);
                // Passing true makes a missing type throw instead of returning null, which lands
                // in the catch below.
                Type type = assembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.ShoulderExtendAllBySubbaseSlope_SWE", true);

                _DrawMethod = type.GetMethod("Draw");
                _GetLogicalNamesMethod = type.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = type.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = type.GetMethod("GetOutputParameters");

                //Create an instance of the subassemble class
                _subassemblyProxy = Activator.CreateInstance(type);

            }
            catch (System.Exception)
            {
                throw;
            }
        }
        static private void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {


            // The third argument asks the compiler to write the assembly to outputDLLPath rather
            // than keep it only in memory.
            CompilerParameters options = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
            options.GenerateExecutable = false;

            using (CSharpCodeProvider provider = new CSharpCodeProvider())
            {
                //provider.CompileAssemblyFromSource does not have file lock issue.
                CompilerResults compilerResults = provider.CompileAssemblyFromSource(options, sourceCodes);

                if (compilerResults.Errors.HasErrors)
                {
                    // This exception escapes the static constructor, so the type becomes unusable
                    // for the rest of the process.
                    string errors = "";
                    foreach (CompilerError error in compilerResults.Errors)
                        errors += Environment.NewLine + error.ToString();
                    throw new ApplicationException("Failed to compile assembly from source!" + errors);
                }
            }
        }
        /// <summary>
        /// Each forwarding call passes no arguments and discards any return value, so the proxy
        /// methods must take no parameters.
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
