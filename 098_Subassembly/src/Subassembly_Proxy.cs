using System;
using System.CodeDom.Compiler;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.CSharp;

namespace Subassembly
{
	 class 길어깨5_보차도경계석
	{
		#region Assembly proxy codes

		/// <summary>
		/// Shared by all instances; each forwarding call reaches this single object.
		/// </summary>
		private static object _subassemblyProxy;

		private static MethodInfo _DrawMethod;
		private static MethodInfo _GetLogicalNamesMethod;
		private static MethodInfo _GetInputParametersMethod;
		private static MethodInfo _GetOutputParametersMethod;

		/// <summary>
		/// Runs once per AppDomain; a template updated while the host runs takes effect only after
		/// a restart.
		/// </summary>
		static 길어깨5_보차도경계석()
		{
			_subassemblyProxy = null;
			_DrawMethod = null;
			_GetLogicalNamesMethod = null;
			_GetInputParametersMethod = null;
			_GetOutputParametersMethod = null;

			var currentFolder = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
			// The dll sits beside this assembly while the template is read from the host
			// executable's folder, so the two can differ.
			var proxyDll = Path.Combine(currentFolder, "bd19af3534a345d99941b68af3ee6d9e_Proxy.dll");
			var applicationFolder = Path.GetDirectoryName(Application.ExecutablePath);
			var proxyTemplateFile = Path.Combine(applicationFolder, "ProxyDllTemplate.tpl");

			var requireUpdating = false;
			if (!File.Exists(proxyDll))
				requireUpdating = true;             // Generated .Net dll doesnt exist. This occurs only once.
			else
			{
				// Proxy tempate file has updated after code generation
				// Let's re-generate the wrapper 
				if (File.Exists(proxyTemplateFile))
				{
					var proxyDllLastUpdateTime = File.GetLastWriteTime(proxyDll);
					var proxyTemplateFileLastUpdateTime = File.GetLastWriteTime(proxyTemplateFile);
					// Rebuild only when the template was written after the dll; equal timestamps
					// keep the existing dll.
					if (proxyDllLastUpdateTime < proxyTemplateFileLastUpdateTime)
						requireUpdating = true;
				}
				else
				{
					// Without a template the existing proxy is loaded as is.
					requireUpdating = false;     // proxy template file doesnt exist (Autocad/Map3d/non-console applications). Just skip it.
				}
			}
			// This block only works when requireUpdating = true.
			if (requireUpdating)
			{
				// Read from proxy template file
				var template = File.ReadAllText(proxyTemplateFile);
				// Replace string %SubassemblyClassName_Proxy% to Subassembly class name
				// Replace string %XamlFileName_Proxy% to Xaml file (without extension)
				// Replace string %Version_Proxy% to Version of this Subassembly.
				var proxyCode = template.Replace("%SubassemblyClassName_Proxy%", "길어깨5_보차도경계석").Replace("%XamlFileName_Proxy%", "bd19af3534a345d99941b68af3ee6d9e").Replace("%Version_Proxy%", "13.2.890.0");
    
				// Load three assemblies that this subassembly references.
				var assemblies = new[] { @"System.Windows.Forms.dll", @"Microsoft.CSharp.dll", @"System.dll" };
    
				// Delete dll file first if it exists
				if (File.Exists(proxyDll))
					File.Delete(proxyDll);
    
				// Compile a subassembly codes
				CompileCodes(proxyCode, assemblies, proxyDll);
			}
			// Initialize methods.
			InitializeMethods(proxyDll);
		}

		/// <summary>
		/// Any load or lookup failure is rethrown, so the type fails to initialize with its cause
		/// rather than callers failing later at Invoke.
		/// </summary>
		private static void InitializeMethods(string dllFile)
		{
			try
			{
				// This can be a litle slow, but only happens once.
				var asm = Assembly.LoadFrom(dllFile);
				// The type name must match the namespace and class produced from the template;
				// true makes a mismatch throw, which the catch below rethrows.
				var subType = asm.GetType("Autodesk.SubassemblyComposer.CivilRuntime.길어깨5_보차도경계석", true);
				_DrawMethod = subType.GetMethod("Draw");
				_GetLogicalNamesMethod = subType.GetMethod("GetLogicalNames");
				_GetInputParametersMethod = subType.GetMethod("GetInputParameters");
				_GetOutputParametersMethod = subType.GetMethod("GetOutputParameters");

				// Create wrapper instance (invoke constructor with no parameters).
				_subassemblyProxy = Activator.CreateInstance(subType);
			}
			catch (Exception)
			{
				throw;
			}
		}

		private static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
		{
			// Setup Compiler parameters
			var compilerParameters = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
			compilerParameters.GenerateExecutable = false;

			using (var cs = new CSharpCodeProvider())
			{
				var ret = cs.CompileAssemblyFromSource(compilerParameters, sourceCodes);
				if (ret.Errors.HasErrors)
				{
					// A compile error escapes the static constructor, so every later use of this
					// class throws TypeInitializationException.
					string errors = "";
					foreach (CompilerError error in ret.Errors)
						errors += Environment.NewLine + error.ToString();
					throw new ApplicationException("Failed to compile assembly from source!" + errors);
				}
			}
		}

		#endregion Assembly proxy codes

		#region Subassembly proxy methods

		public void Draw()
		{

// Invoke wraps exceptions thrown inside the proxy in TargetInvocationException.
_DrawMethod.Invoke(_subassemblyProxy, null 
);

		}

		public void GetLogicalNames()
		{

_GetLogicalNamesMethod.Invoke(_subassemblyProxy, null 
);

		}

		public void GetOutputParameters()
		{

_GetOutputParametersMethod.Invoke(_subassemblyProxy, null 
);

		}

		public void GetInputParameters()
		{

_GetInputParametersMethod.Invoke(_subassemblyProxy, null 
);

		}

		#endregion  Subassembly proxy methods
	}
}
