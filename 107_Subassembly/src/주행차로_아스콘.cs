using System;
using System.Reflection;
using System.IO;
using System.Windows.Forms;

namespace Subassembly
{
	internal class 주행차로_아스콘
	{
		private static object _subassemblyProxy = null;
		private static MethodInfo _DrawMethod = null;
		private static MethodInfo _GetLogicalNamesMethod = null;
		private static MethodInfo _GetInputParametersMethod = null;
		private static MethodInfo _GetOutputParametersMethod = null;

		static 주행차로_아스콘()
		{
			//
			// Retrieve directory where the XAML and DLL files are located.
			//
			string xamlFilePath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
			
			string subassemblyProxy = Path.Combine(xamlFilePath, "848d038cfd3d4d2aace9fe39eb31ff3d_Proxy.dll");
			string proxyDLLTemplateFilePath = Path.GetDirectoryName(Application.ExecutablePath);
			proxyDLLTemplateFilePath = Path.Combine(proxyDLLTemplateFilePath, "ProxyDllTemplate.tpl");

			bool bRunCompiling = false;
			// The proxy is rebuilt when it is missing or older than the template. With an existing
			// proxy but no template, the existing proxy is loaded as it is.
			if(!File.Exists(subassemblyProxy))
				bRunCompiling = true;
			else if(!File.Exists(proxyDLLTemplateFilePath))
				bRunCompiling = false;
			else
			{
				DateTime dateTimeProxyDll = File.GetLastWriteTime(subassemblyProxy);
				DateTime dateTimeTemplate = File.GetLastWriteTime(proxyDLLTemplateFilePath);
				// An equal write time counts as up to date; only a strictly newer template forces
				// a rebuild.
				if(dateTimeProxyDll < dateTimeTemplate)
					bRunCompiling = true;
			}

			if(bRunCompiling)
			{
				string strSourceCodes = File.ReadAllText (proxyDLLTemplateFilePath);
				strSourceCodes = strSourceCodes.Replace("%SubassemblyClassName_Proxy%", "주행차로_아스콘");
				strSourceCodes = strSourceCodes.Replace("%XamlFileName_Proxy%", "848d038cfd3d4d2aace9fe39eb31ff3d");
				strSourceCodes = strSourceCodes.Replace("%Version_Proxy%", "13.2.890.0");

				// We have to load the assemblies from which the contract classes are defined.

				string openingFolderAssembly = "System.Windows.Forms.dll";
				string csharpAssembly = "Microsoft.CSharp.dll";
				string systemAssembly = "System.dll";
				string[] assembliesAshamed = {openingFolderAssembly, csharpAssembly, systemAssembly};
				
				// The old proxy is deleted before compiling so the output path is free for the new
				// DLL.
				if(File.Exists(subassemblyProxy))
					File.Delete(subassemblyProxy);

				CompileCodes (strSourceCodes, assembliesAshamed, subassemblyProxy);
			}

			// Initialize the method references
			InitializeMethods (subassemblyProxy);
		}

		private static void InitializeMethods(string dllFile)
		{
			// Any load or reflection failure is rethrown here with its cause, so the type fails to
			// initialize instead of failing later at the first Invoke.
			try
			{
				// the DLL shoud have been created
				Assembly assembly = Assembly.LoadFrom(dllFile);

				// This full name must match the class the template declares once its placeholders
				// are replaced, or GetType throws.
				Type type = assembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.주행차로_아스콘", true);

				_DrawMethod = type.GetMethod("Draw");
				_GetLogicalNamesMethod = type.GetMethod("GetLogicalNames");
				_GetInputParametersMethod = type.GetMethod("GetInputParameters");
				_GetOutputParametersMethod = type.GetMethod("GetOutputParameters");

				_subassemblyProxy = Activator.CreateInstance(type);
			}
			catch(Exception)
			{
				throw;
			}
		}

		private static void CompileCodes (string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
		{
			// Compilation parameters
			System.CodeDom.Compiler.CompilerParameters parameters =
				new System.CodeDom.Compiler.CompilerParameters (assembliesReferenced, outputDLLPath, true);
			// Paired with the constructor's last argument (true), the DLL is written to disk so
			// LoadFrom can open it afterwards.
			parameters.GenerateExecutable = false;

			// Compile the source codes to a DLL
			using (Microsoft.CSharp.CSharpCodeProvider provider = new Microsoft.CSharp.CSharpCodeProvider ())
			{
				System.CodeDom.Compiler.CompilerResults result = provider.CompileAssemblyFromSource (parameters, new string [1] {sourceCodes});
				if(result.Errors.HasErrors)
				{
					// This exception escapes the static constructor, so the type fails to
					// initialize and every later use of it throws.
					string errors = "";
					foreach (System.CodeDom.Compiler.CompilerError error in result.Errors)
						errors += Environment.NewLine + error.ToString();
					throw new ApplicationException("Failed to compile assembly from source!" + errors);
				}
			}
		}

        	/// <summary>
        	/// All instances share one static proxy object, so every call reaches the same
        	/// instance.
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
