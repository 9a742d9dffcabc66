using System;
using System.IO;
using Microsoft.CSharp;
using System.CodeDom.Compiler;
using System.Reflection;


// SUBASSEMBLY
namespace Subassembly
{
   /// <summary>
   /// This is the Handler class of the subassembly.
   /// 
    /// </summary>
    internal class U형측구
    {
        /// <summary>
        /// This costructor compiles the proxy surrogate and 
        /// loads the references for drawing
        /// </summary>
        /// 

        private static object _subassemblyProxy;
        private static MethodInfo _DrawMethod;
        private static MethodInfo _GetLogicalNamesMethod;
        private static MethodInfo _GetInputParametersMethod;
        private static MethodInfo _GetOutputParametersMethod;

        /// <summary>
        /// Runs once per AppDomain. Any exception that escapes here surfaces as
        /// TypeInitializationException, and the type stays unusable for the rest of the process.
        /// </summary>
        static U형측구()
        {

           _subassemblyProxy = null;
           _DrawMethod = null;
           _GetLogicalNamesMethod = null;
           _GetInputParametersMethod = null;
           _GetOutputParametersMethod = null;

           // The generated DLL is written beside this assembly, but the template is read from the
           // running executable's folder, and these folders can differ.
           string generatedDllPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);

           string outputDLLPath = Path.Combine(generatedDllPath, "593e8ed3c7da40849f3b93b577c04286_Proxy.dll");
           
           string templetFilePath = Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath);
            string templetFile = Path.Combine(templetFilePath, "ProxyDllTemplate.tpl");

            bool buildCode = false;
            if(File.Exists(outputDLLPath))
            {
              if(File.Exists(templetFile))
              {
                      //check date and time 
                            DateTime dllDateTime = File.GetLastWriteTime(outputDLLPath);
                            DateTime tmpDateTime = File.GetLastWriteTime(templetFile);
                             // Rebuilds only when the template is strictly newer. Equal timestamps
                             // keep the existing DLL.
                             if (dllDateTime < tmpDateTime)
                                 buildCode = true;
               }
              else
                      {
                         //use the existing DLL, if the templet file is not found
                         buildCode = false;
                      }
    
                   }
              else
                  {
                          // With no DLL present, the template is read without an existence check,
                          // so a missing template throws here.
                          buildCode = true;
                  }

             if(buildCode)
             {
                // read the file
                string templateCode = File.ReadAllText(templetFile);
     
                 // replace the string to form the source code for the proxy DLL
string proxyCodes = templateCode.Replace("%SubassemblyClassName_Proxy%", "U형측구");
// Tokens must match the template exactly, because Replace is ordinal and case-sensitive.
proxyCodes = proxyCodes.Replace("%XamlFileName_Proxy%", "593e8ed3c7da40849f3b93b577c04286");
proxyCodes = proxyCodes.Replace("%Version_Proxy%", "13.2.890.0");


string winformsDll = "System.Windows.Forms.dll";
 string csharpDll = "Microsoft.CSharp.dll";
 string systemDll = "System.dll";
 // The template code can use only these assemblies plus mscorlib.
 string[] assembliesReferenced = new string[]{ winformsDll, csharpDll, systemDll};


                  //delete old proxy DLL
                                if (File.Exists(outputDLLPath))
                                    File.Delete(outputDLLPath);

               //compiler the source codes to create the proxy dll
               CompileCodes(proxyCodes, assembliesReferenced, outputDLLPath);
                 }

               //Initialize methods
              InitializeMethods(outputDLLPath);
        }

        /// <summary>
        /// This method loads the proxy dll and finds methods to call
        /// </summary>
        /// 
        /// <param name="dllFile"></param>
        private static void InitializeMethods(string dllFile)
        {
            // Any load, lookup or construction failure is rethrown with the original exception as
            // its cause.
            try
            {
                //Load Assembly
                Assembly proxyAssembly = Assembly.LoadFrom(dllFile);
                // throwOnError true makes a missing type throw here instead of returning null.
                Type proxyType = proxyAssembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.U형측구", true);

                //Get methods to be called for drawing
                    _DrawMethod = proxyType.GetMethod("Draw");
                    // GetMethod by name sees only public methods and throws
                    // AmbiguousMatchException if the name is overloaded.
                    _GetLogicalNamesMethod = proxyType.GetMethod("GetLogicalNames");
                    _GetInputParametersMethod = proxyType.GetMethod("GetInputParameters");
                    _GetOutputParametersMethod = proxyType.GetMethod("GetOutputParameters");


                  //create an instance of the proxy 
                  _subassemblyProxy = Activator.CreateInstance(proxyType);
                
            }
            catch (Exception)
            {
                throw;
            }
        }


        /// <summary>
        /// COmpile the code with the help of CSharpCodeProvider
        /// </summary>
        /// 
        /// <param name="sourceCodes"></param>
        /// <param name="assembliesReferenced"></param>
        /// <param name="outputDLLPath"></param>
        private static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {

            // The third argument asks for debug information. The output goes to outputDLLPath
            // rather than memory, so InitializeMethods can load it from disk.
            CompilerParameters parameters = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
            parameters.GenerateExecutable = false;

            using (CSharpCodeProvider provider = new CSharpCodeProvider())
             {
                 CompilerResults results = provider.CompileAssemblyFromSource(parameters, sourceCodes);

                 if (results.Errors.HasErrors)
                    {
                     // This propagates out of the static constructor, so a template that fails to
                     // compile disables the type.
                     string errors = "";
                     foreach (CompilerError error in results.Errors)
                         errors += Environment.NewLine + error.ToString();
                     throw new System.ApplicationException("Failed to compile assembly from source!" + errors);
                     }

        } 
        }


        /// <summary>
        /// Calls the proxy Draw method
        /// </summary>
        public void Draw()
        {
            // Passing null arguments requires the proxy method to take no parameters. Any return
            // value is discarded.
            _DrawMethod.Invoke(_subassemblyProxy, null);
        }


        /// <summary>
        /// Calls the proxy GetLogicalNames method
        /// </summary>
        public void GetLogicalNames()
        {
           _GetLogicalNamesMethod.Invoke(_subassemblyProxy, null);
        }


        /// <summary>
        /// Calls the proxy GetOutputParameters method
        /// </summary>
        public void GetOutputParameters()
        {
           _GetOutputParametersMethod.Invoke(_subassemblyProxy, null);
        }


        /// <summary>
        ///  Calls the proxy GetInputParameters method
        /// </summary>
        public void GetInputParameters()
        {
            _GetInputParametersMethod.Invoke(_subassemblyProxy, null);
        }
    }
}
