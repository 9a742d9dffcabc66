using System;
using System.CodeDom.Compiler;
using System.IO;
using System.Reflection;
using System.Windows.Forms;

namespace Subassembly
{
	/// <summary>
	///SubassemblyComposer created subassembly: 고정길
	/// </summary>
	internal class D1길어깨_아스콘
	{
		#region Proxy

		/// <summary>
		/// Do not modify this block if you will recompile the subassembly using SubassemblyComposer.
		/// If this block of code changed, subassemblies previous created will not be loaded.
		/// </summary>
		static private Object _subassemblyProxy = null; 
		static private System.Reflection.MethodInfo _DrawMethod = null;
		static private System.Reflection.MethodInfo _GetLogicalNamesMethod = null;
		static private System.Reflection.MethodInfo _GetInputParametersMethod = null;
		static private System.Reflection.MethodInfo _GetOutputParametersMethod = null;
		/// <summary>
		/// Runs once per AppDomain before the first use of this type; any exception thrown here
		/// makes the type unusable for the rest of the session.
		/// </summary>
		static D1길어깨_아스콘()
		{
			//Try to generate proxy dll at first time to load the subassembly. Re-generation happens if
			// 1. The proxy dll doesn't exist
			// or
			// 2. The template file is newer than the generated proxy dll file. This typically happens when a new version SubassemblyComposer is installed.
			string currentDirectory = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
			// The file name stem must match the value substituted for %XamlFileName_Proxy% below,
			// so both places change together.
			String proxyFile = Path.Combine(currentDirectory, "d950dbd5fa2d42f4bcbdbec317ab51b6_Proxy.dll");
			String applicationDirectory = Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath);
			String templateFile = Path.Combine(applicationDirectory, "ProxyDllTemplate.tpl");
			
			//Decide whether or not re-generate proxy code.
			//If the template can't be found but the proxy dll exists, no re-generation is needed and it is loaded directly.
			bool needRegenerate = false;
			if (!File.Exists(proxyFile))
				needRegenerate = true;
			else if (File.Exists(templateFile))
			{
				// Only a proxy older than the template is rebuilt. A proxy with a newer or equal
				// timestamp is kept even if its contents differ.
				var proxyDateTime = File.GetLastWriteTime(proxyFile);
				var templateDateTime = File.GetLastWriteTime(templateFile);
				if (proxyDateTime < templateDateTime)
					needRegenerate = true;
			}
		
			//Generate proxy code
			if (needRegenerate)
			{
				//Read template file content
				String proxyTemplateContent = File.ReadAllText(templateFile);
				//Do name replacement based on template placeholders.
				String proxyContent = proxyTemplateContent.Replace("%SubassemblyClassName_Proxy%", "D1길어깨_아스콘");
				proxyContent = proxyContent.Replace("%XamlFileName_Proxy%", "d950dbd5fa2d42f4bcbdbec317ab51b6");
				proxyContent = proxyContent.Replace("%Version_Proxy%", "13.2.890.0");

				// Define referenced assemblies for proxy runtime code compilation
				string assemblyWinForm = @"System.Windows.Forms.dll";
				string assemblyCSharp = @"Microsoft.CSharp.dll";
				string assemblySystem = @"System.dll";
				string[] assemblyList = { assemblyWinForm, assemblyCSharp, assemblySystem };
				
				//Generate the code into the proxy dll
				if(File.Exists(proxyFile))
					File.Delete(proxyFile);
				// A compile error throws out of the static constructor, as load failures do.
				CompileCodes(proxyContent, assemblyList, proxyFile);
			}

			// Load the proxy dll, and initialize all methods
			InitializeMethods(proxyFile);
		}

		/// <summary>
		/// Initialize all methods by using reflection
		/// </summary>
		/// <param name="dllFile">Proxy DLL path</param>
		private static void InitializeMethods(string dllFile)
		{
			// Any failure here is rethrown, so the type fails to initialize with its cause.
			try
			{
				// Initialize all methods by using reflection
				Assembly proxyAssembly = Assembly.LoadFrom(dllFile);
				// throwOnError makes a missing type go to the catch block instead of returning
				// null.
				Type proxyType = proxyAssembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.D1길어깨_아스콘", throwOnError : true);
				// GetMethod returns null without throwing when a name is absent or ambiguous.
				_DrawMethod = proxyType.GetMethod("Draw");
				_GetLogicalNamesMethod = proxyType.GetMethod("GetLogicalNames");
				_GetInputParametersMethod = proxyType.GetMethod("GetInputParameters");
				_GetOutputParametersMethod = proxyType.GetMethod("GetOutputParameters");
				// The instance is created last, after all method lookups have run.
				_subassemblyProxy = Activator.CreateInstance(proxyType);
			}
			catch (Exception)
			{
				// Failed to load the proxy dll to AutoCAD memory
				throw;
			}
		}

		/// <summary>
		/// Compile the code into proxy dll saved in the output path specific.
		/// </summary>
		static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
		{
			System.CodeDom.Compiler.CompilerParameters cp = new System.CodeDom.Compiler.CompilerParameters(
				assembliesReferenced, outputDLLPath, true);

			// Dll only, no exe and symbol files
			cp.GenerateExecutable = false;

			using (var provider = new Microsoft.CSharp.CSharpCodeProvider())
			{
				System.CodeDom.Compiler.CompilerResults cr =
					provider.CompileAssemblyFromSource(cp, sourceCodes);
				if (cr.Errors.HasErrors)
				{
					string errors = "";
					foreach (CompilerError error in cr.Errors)
						errors += Environment.NewLine + error.ToString();
					throw new ApplicationException("Failed to compile assembly from source!" + errors);
				}
			}
		}
		#endregion

		public void Draw()
		{
			// A null argument list means the proxy's Draw must take no parameters. Any return
			// value is discarded, and the same holds for the methods below.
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
