using System;
using System.Reflection;
using System.Windows.Forms;
using System.IO;
using System.CodeDom.Compiler;
using Microsoft.CSharp;

namespace Subassembly
{
    /// <summary>
    /// Implements a proxy class that is based on the subassembly implementation.
    /// </summary>
    internal class Internal_Multi_Track
    {
        #region Fields
        // The Proxy Subassembly object.
        private static object _subassemblyProxy = null;

        // For the individual functions.
        private static MethodInfo _DrawMethod = null;
        private static MethodInfo _GetLogicalNamesMethod = null;
        private static MethodInfo _GetInputParametersMethod = null;
        private static MethodInfo _GetOutputParametersMethod = null;
        #endregion

        #region Public Methods
        /// <summary>
        /// Runs once, on first use of the class. An exception thrown here makes every later use of
        /// the class fail with TypeInitializationException.
        /// </summary>
        static Internal_Multi_Track()
        {
            // Figure out the full path of this assembly and make sure we can locate THIS subassembly's proxy DLL.
            string assemblyFolder = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
            // The DLL is expected next to this assembly, not next to the host executable.
            string proxyDLLFullPath = Path.Combine(assemblyFolder, "dc28caf553b74e6b9cd42221f84db4bb_Proxy.dll");

            // Check if an update to the proxy code template is available in the folder of Autodesk Subassembly Composer Toolset.
            string proxyCodeTemplatePath = Path.GetDirectoryName(Application.ExecutablePath);
            // The template is looked for beside the host process's executable, which is a
            // different folder from the DLL's.
            string proxyCodeTemplateFullPath = Path.Combine(proxyCodeTemplatePath, "ProxyDllTemplate.tpl");

            // Flag to indicate need to update the proxy DLL with the latest proxy code template.
            bool toUpdateProxyDLL = false;

            // With no DLL, the template is the only source, so the DLL is always rebuilt.
            if (!File.Exists(proxyDLLFullPath))
            {
                toUpdateProxyDLL = true;
            }
            else
            {
                // Check if we need to upgrade the proxy DLL.
                if (File.Exists(proxyCodeTemplateFullPath))
                {
                    // Local write times are compared. Copying the DLL can change its timestamp and
                    // alter this decision.
                    var proxyDLLWriteTime = File.GetLastWriteTime(proxyDLLFullPath);
                    var proxyCodeTemplateWriteTime = File.GetLastWriteTime(proxyCodeTemplateFullPath);

                    // Check the date timestamp to see if we need to update the proxy DLL file.  The timestamp in 
                    // Proxy code template file should be updated whenever there is something new in Proxy DLL template.
                    if (proxyDLLWriteTime < proxyCodeTemplateWriteTime)
                        toUpdateProxyDLL = true;
                }
                else
                    toUpdateProxyDLL = false;
            }

            // Reaching here with the flag set while the DLL is missing needs the template file to
            // exist, because ReadAllText throws if it does not.
            if (toUpdateProxyDLL)
            {
                // Read a proxy dll source codes and create proxy dll from source codes.
                string proxyDllSourceCodes = File.ReadAllText(proxyCodeTemplateFullPath);

                // Replace some tokens in the source codes with meaningful names.
                proxyDllSourceCodes = proxyDllSourceCodes.Replace("%SubassemblyClassName_Proxy%", "Internal_Multi_Track");
                // This token must match the identifier in the DLL's file name, so the template and
                // the output DLL refer to the same subassembly.
                proxyDllSourceCodes = proxyDllSourceCodes.Replace("%XamlFileName_Proxy%", "dc28caf553b74e6b9cd42221f84db4bb");
                proxyDllSourceCodes = proxyDllSourceCodes.Replace("%Version_Proxy%", "12.0.842.0");

                string winFormAssemblyFileName = "System.Windows.Forms.dll", cSharpAssemblyFileName = "Microsoft.CSharp.dll", systemAssemblyFileName = "System.dll";

                // Only these three framework assemblies are referenced, so the template can use
                // only types from them.
                string[] assemblyReferenced = new string[] { winFormAssemblyFileName, cSharpAssemblyFileName, systemAssemblyFileName };

                // Delete the existing proxy dll and re-create it.
                if (File.Exists(proxyDLLFullPath))
                    File.Delete(proxyDLLFullPath);
                CompileCodes(proxyDllSourceCodes, assemblyReferenced, proxyDLLFullPath);
            }

            // A DLL that is already up to date is loaded from disk, skipping compilation.
            InitializeMethods(proxyDLLFullPath);
        }

        private static void InitializeMethods(string dllFile)
        {
            // Load proxy dll into memory.
            try
            {
                // LoadFrom runs after compilation has finished, so it loads the newly written
                // file.
                Assembly md = Assembly.LoadFrom(dllFile);

                // The type of this subassembly proxy.
                Type subassemblyProxyType = md.GetType("Autodesk.SubassemblyComposer.CivilRuntime.Internal_Multi_Track", true);

                // Grab the MethodInfo so we can call it later.
                _DrawMethod = subassemblyProxyType.GetMethod("Draw");
                // GetMethod by name alone returns null for a missing method. It throws if the name
                // is overloaded.
                _GetLogicalNamesMethod = subassemblyProxyType.GetMethod("GetLogicalNames");
                _GetInputParametersMethod = subassemblyProxyType.GetMethod("GetInputParameters");
                _GetOutputParametersMethod = subassemblyProxyType.GetMethod("GetOutputParameters");

                // Instantiate the proxy
                _subassemblyProxy = Activator.CreateInstance(subassemblyProxyType);
            }
            catch (Exception)
            {
                throw;
            }
        }

        private static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {
            // The third argument asks for an in-memory assembly. The output path is still set, so
            // the same path is loaded afterward.
            CompilerParameters compilerParams = new CompilerParameters(assembliesReferenced, outputDLLPath, true);

            // Create a DLL
            compilerParams.GenerateExecutable = false;
            using (CSharpCodeProvider codeProvider = new CSharpCodeProvider())
            {
                CompilerResults result = codeProvider.CompileAssemblyFromSource(compilerParams, sourceCodes);
                // Warnings alone do not stop the build. Only errors throw, and the static
                // constructor passes that throw on.
                if (result.Errors.HasErrors)
                {
                    string errors = "";
                    foreach (CompilerError error in result.Errors)
                        errors += Environment.NewLine + error.ToString();
                    throw new ApplicationException("Failed to compile assembly from source!" + errors);
                }
            }
        }

        /// <summary>
        /// Wraps the Draw function from the subassembly.
        /// </summary>
        public void Draw()
        {
            // Call the real subassembly function.
            _DrawMethod.Invoke(_subassemblyProxy, null);
        }

        /// <summary>
        /// Wraps the GetLogicalNames function from the subassembly.
        /// </summary>
        public void GetLogicalNames()
        {
            // Call the real subassembly function.
            _GetLogicalNamesMethod.Invoke(_subassemblyProxy, null);
        }

        /// <summary>
        /// Wraps the GetOutputParameters function from the subassembly.
        /// </summary>
        public void GetOutputParameters()
        {
            // Call the real subassembly function.
            _GetOutputParametersMethod.Invoke(_subassemblyProxy, null);
        }

        /// <summary>
        /// Wraps the GetInputParameters function from the subassembly.
        /// </summary>
        public void GetInputParameters()
        {
            // Call the real subassembly function.
            _GetInputParametersMethod.Invoke(_subassemblyProxy, null);
        }
        #endregion
    }
}
