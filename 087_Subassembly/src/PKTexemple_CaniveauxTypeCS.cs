using System;
using System.CodeDom.Compiler;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.CSharp;

namespace Subassembly
{
    internal class PKTexemple_CaniveauxTypeCS
    {
        /// <summary>
        /// This object is used to encapsulate a subassembly instance, so we can fetch this actual subassembly instance later
        /// </summary>
        static object _subassemblyProxy;

        // Pre-initialize some MethodInfo objects, so we can just "execute" them later. This will have better performance
        private static System.Reflection.MethodInfo _DrawMethod;

        private static System.Reflection.MethodInfo _GetLogicalNamesMethod;

        private static System.Reflection.MethodInfo _GetInputParametersMethod;

        private static System.Reflection.MethodInfo _GetOutputParametersMethod;

        ///<summary>
        /// Initialize all member fields
        ///</summary>
        static PKTexemple_CaniveauxTypeCS()
        {
            // The static constructor runs once per AppDomain, so every instance of this class
            // shares the same loaded proxy and method handles.
            _subassemblyProxy = null;
            _DrawMethod = null;
            _GetLogicalNamesMethod = null;
            _GetInputParametersMethod = null;
            _GetOutputParametersMethod = null;

            // proxy dll file
            string executingAssemblyPath = System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            // The dll sits beside this assembly, while the template is looked up beside the host
            // executable, and these may be different folders.
            string proxyDLLPath = System.IO.Path.Combine(executingAssemblyPath, "7d67667cd3284d3db5348c6e4fcafea3_Proxy.dll");

            // template file
            string exeFilePath = System.IO.Path.GetDirectoryName(Application.ExecutablePath);
            var proxyDLLTemplate = System.IO.Path.Combine(exeFilePath, "ProxyDllTemplate.tpl");

            bool needCreateProxyDLL = false;

            // check whether we need to create the proxy dll. We need to create it when the dll doesn't exist; It exists but our source template file is newer than the dll
            if (!File.Exists(proxyDLLPath))
            {
                needCreateProxyDLL = true;
            }
            else
            {
                // With a dll present but no template, there is no way to check freshness, so the
                // existing dll is loaded as is.
                if (File.Exists(proxyDLLTemplate))
                {
                    DateTime lastDLLWriteTime = File.GetLastWriteTime(proxyDLLPath);
                    DateTime lastXmlWriteTime = File.GetLastWriteTime(proxyDLLTemplate);

                    // Only a strictly newer template triggers a rebuild; equal timestamps keep the
                    // existing dll.
                    if (lastDLLWriteTime < lastXmlWriteTime)
                    {
                        needCreateProxyDLL = true;
                    }
                }
                else
                {
                    // Load the existing dll as is
                    InitializeMethods(proxyDLLPath);
                    return;
                }
            }

            // Compile the template into a dll
            if (needCreateProxyDLL)
            {
                string xmlText = System.IO.File.ReadAllText(proxyDLLTemplate);
                // The class name substituted here must be the one looked up by name in
                // InitializeMethods, or the type lookup fails.
                string proxyDLLCodes = xmlText.Replace("%SubassemblyClassName_Proxy%", "PKTexemple_CaniveauxTypeCS");
                proxyDLLCodes = proxyDLLCodes.Replace("%XamlFileName_Proxy%", "7d67667cd3284d3db5348c6e4fcafea3");
                proxyDLLCodes = proxyDLLCodes.Replace("%Version_Proxy%", "10.5.503.0");

                // These are the only references the generated source can rely on; anything else
                // the template uses must be added here.
                String[] assembliesReferenced = new String[] { "System.Windows.Forms.dll", "Microsoft.CSharp.dll", "System.dll" };

                // if there's already a proxy dll, we need to delete it first
                if (File.Exists(proxyDLLPath))
                {
                    // Removing the old dll first means a failed compile leaves no dll behind, so
                    // the next load sees it missing and tries to build again.
                    File.Delete(proxyDLLPath);
                }

                CompileCodes(proxyDLLCodes, assembliesReferenced, proxyDLLPath);
            }

            InitializeMethods(proxyDLLPath);
        }

        /// <summary>
        /// Initialize all member methods.
        /// In this method, it will load the DLL file a subassembly needs, create an instance for a subassembly
        /// and then initialize the method pointer
        /// </summary>
        static private void InitializeMethods(string dllFile)
        {
            try
            {
                Assembly dllAssembly = Assembly.LoadFrom(dllFile);
                // Passing true makes a missing type throw, so it lands in the catch below instead
                // of returning null; the namespace part of this name has to match what the
                // template declares.
                Type subassemblyClassType = dllAssembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.PKTexemple_CaniveauxTypeCS", true);


                // GetMethod by name alone throws AmbiguousMatchException if the compiled class has
                // more than one overload with this name.
                _DrawMethod = subassemblyClassType.GetMethod("Draw");

                _GetLogicalNamesMethod = subassemblyClassType.GetMethod("GetLogicalNames");

                _GetInputParametersMethod = subassemblyClassType.GetMethod("GetInputParameters");

                _GetOutputParametersMethod = subassemblyClassType.GetMethod("GetOutputParameters");


                // create an instance from a subassembly class, then encapsulate this instance into an object so we can fetch this 
                // actual subassembly instance later
                _subassemblyProxy = System.Activator.CreateInstance(subassemblyClassType);
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// This function emits a new assembly using the passed in C# code.
        /// </summary>
        /// <param name="sourceCodes">The C# codes to be compiled into a dll assembly</param> 
        /// <param name="assembliesReferenced">Reference assemblies used by the passed in C# source code</param> 
        /// <param name="outputDLLPath">The output dll file path</param> 
        static private void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {
            // The third argument turns on debug information; the output is written to the given
            // file path rather than kept only in memory.
            CompilerParameters compilerParameters = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
            compilerParameters.GenerateExecutable = false;

            using (CSharpCodeProvider foundAssembly = new CSharpCodeProvider())
            {
                CompilerResults compilerResults = foundAssembly.CompileAssemblyFromSource(compilerParameters, sourceCodes);

                if (true == compilerResults.Errors.HasErrors)
                {
                    // Thrown from inside the static constructor, this surfaces as a
                    // TypeInitializationException, and the type stays unusable for the rest of the
                    // AppDomain.
                    string errors = "";
                    foreach (CompilerError error in compilerResults.Errors)
                        errors += Environment.NewLine + error.ToString();
                    throw new ApplicationException("Failed to compile assembly from source!" + errors);
                }
            }

        }

        #region Methods needed by binding/triggers

        ///<summary>
        /// It calls Draw method in a subassembly. 
        ///</summary>
        public void Draw()
        {
            // A null argument array matches the parameterless Draw in the compiled class.
            _DrawMethod.Invoke(_subassemblyProxy, null);
        }

        ///<summary>
        /// It calls GetLogicalNames method in a subassembly. 
        ///</summary>
        public void GetLogicalNames()
        {
            _GetLogicalNamesMethod.Invoke(_subassemblyProxy, null);
        }

        ///<summary>
        /// It calls GetOutputParameters method in a subassembly. 
        ///</summary>
        public void GetOutputParameters()
        {
            _GetOutputParametersMethod.Invoke(_subassemblyProxy, null);
        }

        ///<summary>
        /// It calls GetInputParameters method in a subassembly. 
        ///</summary>
        public void GetInputParameters()
        {
            _GetInputParametersMethod.Invoke(_subassemblyProxy, null);
        }
        #endregion
    }
}
