/*
 * On first use of the class, the static constructor makes sure a proxy DLL exists beside this
 * assembly. It compiles one from a text template in the host executable's folder when the DLL is
 * missing or older than the template. It then loads the DLL, looks up four methods by name and
 * creates one proxy instance. All of these live in static fields, so every instance of this class
 * forwards its calls, by reflection and with no arguments, to that single shared proxy object.
 */
using System;
using System.IO;
using System.Reflection;
using System.CodeDom.Compiler;
using Microsoft.CSharp;
using System.Windows.Forms;

namespace Subassembly
{
    internal class 단선_철도
	{
        /// <summary>
        /// Set once by InitializeMethods and shared by all instances; the MethodInfo fields below
        /// are invoked against it.
        /// </summary>
        static object _subassemblyProxy = null;
        static MethodInfo _DrawMethod = null;
        static MethodInfo _GetLogicalNamesMethod = null;
        static MethodInfo _GetInputParametersMethod = null;
        static MethodInfo _GetOutputParametersMethod = null;


        static 단선_철도()
        {
            // check to see if we need to regenerate proxy source-code from template/codes in .xml
            string gendProxyDLLDir = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            // The proxy DLL sits next to the executing assembly, but the template is read from the
            // host executable's folder, and the two folders need not be the same.
            string gendProxyDLLPath = Path.Combine(gendProxyDLLDir, "c90dc3695c824afd9fd484aefbebc5a4_Proxy.dll");


            string dllTemplateDir = Path.GetDirectoryName(Application.ExecutablePath);
            string dllTemplatePath = Path.Combine(dllTemplateDir, "ProxyDllTemplate.tpl");

            bool genNeeded = false;
            if (!File.Exists(gendProxyDLLPath))
                genNeeded = true;
            else
            {
                if (File.Exists(dllTemplatePath))
                {
                    DateTime genDLLTime = File.GetLastWriteTime(gendProxyDLLPath);
                    DateTime dllTemplateTime = File.GetLastWriteTime(dllTemplatePath);
                    // Only a strictly newer template triggers regeneration: a DLL written at 10:00
                    // and a template saved at 11:00 regenerate, while equal timestamps keep the
                    // DLL.
                    if (genDLLTime < dllTemplateTime)
                        genNeeded = true; // template/codes in .xml are newer than corresponding proxy dll

                }
                else
                    genNeeded = false; // can't find the dll template, keep the existing dll
            }

            if (genNeeded)
            {
                // Any exception from reading, compiling or loading escapes the static constructor,
                // so the runtime reports it as a TypeInitializationException and the type stays
                // unusable for the rest of the process.
                string proxySrc = File.ReadAllText(dllTemplatePath);
                // The three placeholders are replaced as plain text, so the template must spell
                // them exactly, percent signs included.
                proxySrc = proxySrc.Replace("%SubassemblyClassName_Proxy%", "단선_철도");
                proxySrc = proxySrc.Replace("%XamlFileName_Proxy%", "c90dc3695c824afd9fd484aefbebc5a4");
                proxySrc = proxySrc.Replace("%Version_Proxy%", "13.3.854.0");
                string winformsDLL = "System.Windows.Forms.dll";
                string csharpDLL = "Microsoft.CSharp.dll";
                string systemDLL = "System.dll";

                string[] assembliesReferenced = new string[] { winformsDLL, csharpDLL, systemDLL};
                

                if (File.Exists(gendProxyDLLPath)) // delete the file before regenerating it
                    File.Delete(gendProxyDLLPath);

                CompileCodes(proxySrc, assembliesReferenced, gendProxyDLLPath);
            }

            InitializeMethods(gendProxyDLLPath);
        }


        static void InitializeMethods(string dllFile)
        {
            try
            {
                Assembly proxyAssembly = Assembly.LoadFrom(dllFile);
                // Passing true makes a missing type throw, which the catch passes on to the caller.
                Type proxyClassType = proxyAssembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.단선_철도", true);

                // GetMethod(string) returns null when the type has no public method of that name,
                // and throws AmbiguousMatchException if the name is overloaded.
                _DrawMethod = proxyClassType.GetMethod("Draw");
                _GetLogicalNamesMethod = proxyClassType.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = proxyClassType.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = proxyClassType.GetMethod("GetOutputParameters");
                
                // The proxy type needs a public parameterless constructor for this call to
                // succeed.
                _subassemblyProxy = Activator.CreateInstance(proxyClassType);
               
            }
            catch (Exception)
            {
                // A bare throw rethrows the exception and keeps its original stack trace.
                throw;
            }
        }


       	static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {
			// reference dlls

            CompilerParameters parameters = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
            // False makes the compiler emit a class library rather than an executable.
            parameters.GenerateExecutable = false;

            CompilerResults results;
            using (CSharpCodeProvider provider = new CSharpCodeProvider())
            {
                results = provider.CompileAssemblyFromSource(parameters, sourceCodes);
                if (results.Errors.HasErrors)
                {
                    string errors = "";
                    // HasErrors ignores warnings, but this loop adds every entry, so the message
                    // lists warnings too.
                    foreach (CompilerError error in results.Errors)
                        errors += Environment.NewLine + error.ToString();
                    throw new ApplicationException("Failed to compile assembly from source!" + errors);
                }
            }
        }

		public void Draw()
        {
            // A null argument array only matches a method that takes no parameters, and any value
            // it returns is discarded.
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
