using System;

namespace Subassembly
{
	internal class LaneOutsideSuper_SWE
	{
		/// <summary>
		/// Shared by all instances; set once by the static constructor, which fails if loading or
		/// reflection fails.
		/// </summary>
		private static object _subassemblyProxy;
		private static System.Reflection.MethodInfo _DrawMethod;
		private static System.Reflection.MethodInfo _GetLogicalNamesMethod;
		private static System.Reflection.MethodInfo _GetInputParametersMethod;
		private static System.Reflection.MethodInfo _GetOutputParametersMethod;

		static LaneOutsideSuper_SWE()
		{
			_subassemblyProxy = null;
			_DrawMethod = null;
			_GetLogicalNamesMethod = null;
			_GetInputParametersMethod = null;
			_GetOutputParametersMethod = null;			
			
			//First to check whether the proxy dll should be updated, by 
			//checking the last update time of related files
			string currentDllLocation = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
			string proxyDllLocation = System.IO.Path.Combine(currentDllLocation, "e2bc81457e204aef96c6ec857c913f21_Proxy.dll");
			
			string autocadLocation = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath);
			string templateFileLocation = System.IO.Path.Combine(autocadLocation, "ProxyDllTemplate.tpl");

			bool compileProxyDll = false;
			// A missing proxy forces a compile even if the template is absent, in which case
			// ReadAllText below throws inside the static constructor.
			if (!System.IO.File.Exists(proxyDllLocation))
			    compileProxyDll = true;
			else
			{
				if (System.IO.File.Exists(templateFileLocation))
				{
					DateTime dtProxyDllLastWriteTime = System.IO.File.GetLastWriteTime(proxyDllLocation);
					DateTime dtSoucreFileLastWriteTime = System.IO.File.GetLastWriteTime(templateFileLocation);			
					
					//If the template file is newer, then the proxy dll needs to be updated.
					if (dtProxyDllLastWriteTime < dtSoucreFileLastWriteTime)				  
						compileProxyDll = true;
				}
				else
				{
					// With a proxy present but no template there is nothing to compare against, so
					// the existing proxy is used as it is.
					compileProxyDll = false;
				}
			}
			
			if (compileProxyDll)
			{
				// Placeholders are replaced with this class's fixed name, XAML file name and
				// version before compiling.
				string proxyClassVersion = System.IO.File.ReadAllText(templateFileLocation);
				proxyClassVersion = proxyClassVersion.Replace("%SubassemblyClassName_Proxy%", "LaneOutsideSuper_SWE");
				proxyClassVersion = proxyClassVersion.Replace("%XamlFileName_Proxy%", "e2bc81457e204aef96c6ec857c913f21");
				proxyClassVersion = proxyClassVersion.Replace("%Version_Proxy%", "11.0.635.0");

				string assemblyWindowsFormsDll = "System.Windows.Forms.dll";
				string assemblyMicrosoftCSharpDll = "Microsoft.CSharp.dll";
				string assemblySystemDll = "System.dll";
				string[] assembliesFileReference = new string[] { assemblyWindowsFormsDll, assemblyMicrosoftCSharpDll,  assemblySystemDll};

				// The old proxy is removed first so the compiler can write the new file to the
				// same path.
				if (System.IO.File.Exists(proxyDllLocation))
						System.IO.File.Delete(proxyDllLocation);

				CompileCodes(proxyClassVersion, assembliesFileReference, proxyDllLocation);
			}

			//After the proxy dll has been generated or found, lock the dll and initialize the methods.
			InitializeMethods(proxyDllLocation);
		}
		
		private static void InitializeMethods(string dllFile)
		{
			// Any load, type lookup or construction failure is rethrown, so the type fails to
			// initialize with its cause.
			try
			{
				// LoadFrom keeps the file loaded for the process lifetime, so it cannot be deleted
				// or rebuilt until the host restarts.
				System.Reflection.Assembly proxyAssembly = System.Reflection.Assembly.LoadFrom(dllFile);
				Type proxyClass =  proxyAssembly.GetType("Autodesk.SubassemblyComposer.CivilRuntime.LaneOutsideSuper_SWE", true);

				//Initialize the interface methods.
				_DrawMethod = proxyClass.GetMethod("Draw");				_GetLogicalNamesMethod = proxyClass.GetMethod("GetLogicalNames");				_GetInputParametersMethod = proxyClass.GetMethod("GetInputParameters");				_GetOutputParametersMethod = proxyClass.GetMethod("GetOutputParameters");
					
				_subassemblyProxy = System.Activator.CreateInstance(proxyClass);
			}
			catch (Exception)
			{
				throw;
			}
		}
		
		private static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
		{
			// The third argument asks for debug information; output goes straight to the given
			// path rather than memory.
			System.CodeDom.Compiler.CompilerParameters ccp = new System.CodeDom.Compiler.CompilerParameters(assembliesReferenced, outputDLLPath, true);
			ccp.GenerateExecutable = false;

			using(Microsoft.CSharp.CSharpCodeProvider provider = new Microsoft.CSharp.CSharpCodeProvider())
			{
				System.CodeDom.Compiler.CompilerResults compileResult = provider.CompileAssemblyFromSource(ccp, new String[]{sourceCodes});
				// Any compile error aborts the static constructor, so the type fails to
				// initialize.
				if (compileResult.Errors.HasErrors)
				{
					string errors = "";
					foreach (System.CodeDom.Compiler.CompilerError error in compileResult.Errors)
						errors += Environment.NewLine + error.ToString();
					throw new System.ApplicationException("Failed to compile assembly from source!" + errors);
				}
			}
		}
		
		public void Draw()
		{
			// All wrappers pass no arguments and discard the return value.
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
