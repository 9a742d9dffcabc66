namespace Subassembly
{
	using System;
	using System.Reflection;
	using System.IO;
	using System.CodeDom.Compiler;
	using System.Windows.Forms;
	using Microsoft.CSharp;

	/// <summary>
	/// Loads a helper assembly built from a template and forwards four parameterless calls to an
	/// instance of its type by reflection. All state is static, so the build-and-load runs once per
	/// application domain.
	/// </summary>
	internal class CaniveauxTypeCS
	{
		private static object _subassemblyProxy;
		private static MethodInfo _DrawMethod;
		private static MethodInfo _GetLogicalNamesMethod;
		private static MethodInfo _GetInputParametersMethod;
		private static MethodInfo _GetOutputParametersMethod;
		static CaniveauxTypeCS()
		{
			_subassemblyProxy = null;
			_DrawMethod = null;
			_GetLogicalNamesMethod = null;
			_GetInputParametersMethod = null;
			_GetOutputParametersMethod = null;
			string assemblyPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
			string proxyDLL = Path.Combine(assemblyPath, "b9525394441a4a4dacaa1b8543f7561a_Proxy.dll");
			string templateFilePath = Path.GetDirectoryName(Application.ExecutablePath);
			templateFilePath = Path.Combine(templateFilePath, "ProxyDllTemplate.tpl");

			// The helper is rebuilt when it is missing, or when it is older than the template. If
			// the helper exists but the template does not, the existing helper is left in place
			// and loaded as it is.
			bool mustRegenerateProxy = false;
			if (!File.Exists(proxyDLL))
				mustRegenerateProxy = true;
			else if (File.Exists(templateFilePath))
			{
				DateTime dllTime = File.GetLastWriteTime(proxyDLL);
				DateTime templateTime = File.GetLastWriteTime(templateFilePath);
				if (dllTime < templateTime)
					mustRegenerateProxy = true;
			}
			else
			{
				// No template file: the proxy is not regenerated, the existing one is loaded
				InitializeMethods(proxyDLL);
				return;
			}

			if (mustRegenerateProxy)
			{
				string sourceCodes = File.ReadAllText(templateFilePath);
				sourceCodes = sourceCodes.Replace("%SubassemblyClassName_Proxy%", "CaniveauxTypeCS");
				sourceCodes = sourceCodes.Replace("%XamlFileName_Proxy%", "b9525394441a4a4dacaa1b8543f7561a");
				sourceCodes = sourceCodes.Replace("%Version_Proxy%", "10.5.503.0");

				string dll1 = "System.Windows.Forms.dll";
				string dll2 = "Microsoft.CSharp.dll";
				string dll3 = "System.dll";

				string[] assembliesReferenced = new string[] { dll1, dll2, dll3 };

				// The old helper is deleted before compiling. If compiling then fails, the helper
				// no longer exists, so the next run tries to rebuild it again.
				if (File.Exists(proxyDLL))
					File.Delete(proxyDLL);
				CompileCodes(sourceCodes, assembliesReferenced, proxyDLL);
			}

			InitializeMethods(proxyDLL);
		}

		private static void InitializeMethods(string dllFile)
		{
			// Any load or lookup failure is passed on to the caller with its original cause.
			try
			{
				Assembly assembly = Assembly.LoadFrom(dllFile);
				// The type name is fixed here and must match the class that the template declares
				// once the placeholders are filled in.
				Type sybassemblyType = assembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.CaniveauxTypeCS", true);
				_DrawMethod = sybassemblyType.GetMethod("Draw");
				_GetLogicalNamesMethod = sybassemblyType.GetMethod("GetLogicalNames");
				_GetInputParametersMethod = sybassemblyType.GetMethod("GetInputParameters");
				_GetOutputParametersMethod = sybassemblyType.GetMethod("GetOutputParameters");
				_subassemblyProxy = Activator.CreateInstance(sybassemblyType);
			}
			catch (Exception)
			{
				throw;
			}
		}

		private static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
		{
			// Passing true keeps the compiled assembly in the output file, which InitializeMethods
			// then loads by its path.
			CompilerParameters compilerParameters = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
			compilerParameters.GenerateExecutable = false;

			using (CSharpCodeProvider provider = new CSharpCodeProvider())
			{
				var r = provider.CompileAssemblyFromSource(compilerParameters, new string[] { sourceCodes });
				if (r.Errors.HasErrors)
				{
					string errors = "";
					foreach (CompilerError error in r.Errors)
						errors += Environment.NewLine + error.ToString();
					throw new System.ApplicationException("Failed to compile assembly from source!" + errors);
				}
			}
		}

		/// <summary>
		/// Draw from Autodesk.SubassemblyComposer.CivilRuntime.CaniveauxTypeCS
		/// </summary>
		public void Draw()
		{
			// The method is invoked with no arguments, so the template's Draw must take no
			// parameters. The same rule holds for the other three forwards.
			_DrawMethod.Invoke(_subassemblyProxy, null);
		}

		/// <summary>
		/// GetLogicalNames from Autodesk.SubassemblyComposer.CivilRuntime.CaniveauxTypeCS
		/// </summary>
		public void GetLogicalNames()
		{
			_GetLogicalNamesMethod.Invoke(_subassemblyProxy, null);
		}

		/// <summary>
		/// GetOutputParameters from Autodesk.SubassemblyComposer.CivilRuntime.CaniveauxTypeCS
		/// </summary>
		public void GetOutputParameters()
		{
			_GetOutputParametersMethod.Invoke(_subassemblyProxy, null);
		}

		/// <summary>
		/// GetInputParameters from Autodesk.SubassemblyComposer.CivilRuntime.CaniveauxTypeCS
		/// </summary>
		public void GetInputParameters()
		{
			_GetInputParametersMethod.Invoke(_subassemblyProxy, null);
		}
	}
}
