/*
 * Keeps a reflection proxy around a helper assembly that is compiled at run time. On first use,
 * the static constructor makes sure a proxy DLL exists next to this assembly. It compiles that DLL
 * from a text template when the DLL is missing or older than the template. It then loads the DLL,
 * looks up one type and four parameterless methods by name, and creates a single shared instance.
 * The four public methods forward each call through reflection to that instance, so they rely on
 * the static constructor having finished.
 */
namespace Subassembly
{
    using System;
    using System.IO;
    using System.Reflection;
    using System.CodeDom.Compiler;
    using Microsoft.CSharp;



    internal class Left_Hand_Multi_Track
    {
        /// <summary>
        /// Created once in InitializeMethods and shared by every wrapper object, since all of these
        /// fields are static.
        /// </summary>
        private static object _subassemblyProxy;
        private static System.Reflection.MethodInfo _DrawMethod;
        private static System.Reflection.MethodInfo _GetLogicalNamesMethod;
        private static System.Reflection.MethodInfo _GetInputParametersMethod;
        private static System.Reflection.MethodInfo _GetOutputParametersMethod;


        static Left_Hand_Multi_Track()
        {
            _subassemblyProxy = null;
            _DrawMethod = null;
            _GetLogicalNamesMethod = null;
            _GetInputParametersMethod = null;
            _GetOutputParametersMethod = null;
                        
            // The proxy DLL lives beside the running module, while the template is looked up
            // beside the host executable, which can be a different folder.
            string _SubassemblyNETModuleDir = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
            string _localDllFilePath = Path.Combine(_SubassemblyNETModuleDir, "5ae6aebc126b4667b7269e7b492a35a7_Proxy.dll");
            string _templateDir = Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath);
            string _templateFilePath = Path.Combine(_templateDir, "ProxyDllTemplate.tpl");

            // Compilation happens when no DLL exists, or when the template exists and was written
            // after the DLL. An existing DLL with no template beside it is reused as is.
            bool shouldCompile = false;

            if (!File.Exists(_localDllFilePath))
                shouldCompile = true;
            else
            {
                if (File.Exists(_templateFilePath))  // template file doesn't exists means the this generated proxy assembly is used when installation. At this time, it is better to use the generated local proxy assembly rather than recompile it.
                {
                    DateTime _localDllFileCreatedTime = File.GetLastWriteTime(_localDllFilePath);
                    DateTime _templateFileCreatedTime = File.GetLastWriteTime(_templateFilePath);
                
                    // A DLL last written before the template makes this true, so the proxy is
                    // rebuilt from the newer template.
                    if (_localDllFileCreatedTime < _templateFileCreatedTime)
                        shouldCompile = true;                                    // Local proxy is outdated, recompile it
                }
            }

            
            if(shouldCompile)
            {
                string _sourceCode = File.ReadAllText(_templateFilePath);
                // Placeholders are filled by plain text replacement, so any placeholder not listed
                // here stays in the source and reaches the compiler unchanged.
                string _sourceCodeCompleted = _sourceCode.Replace("%SubassemblyClassName_Proxy%", "Left_Hand_Multi_Track");
                _sourceCodeCompleted = _sourceCodeCompleted.Replace("%XamlFileName_Proxy%", "5ae6aebc126b4667b7269e7b492a35a7");
                _sourceCodeCompleted = _sourceCodeCompleted.Replace("%Version_Proxy%", "12.0.842.0");
                string _assembly1 = @"System.Windows.Forms.dll";
                string _assembly2 = @"Microsoft.CSharp.dll";
                string _assembly3 = @"System.dll";
                
                // Only these three libraries are referenced, so the template source can use only
                // types they provide.
                string[] _libraryList = new string[] { _assembly1, _assembly2, _assembly3 };
                
                // override the dll if exists
                if (File.Exists(_localDllFilePath))
                    File.Delete(_localDllFilePath);
                    
                CompileCodes(_sourceCodeCompleted, _libraryList, _localDllFilePath);
            }
            
            // This runs whether or not compilation happened, and loads either the freshly built
            // DLL or the existing one from the same path.
            InitializeMethods(_localDllFilePath);
        }

        private static void InitializeMethods(string dllFile)
        {            
            // Load or reflection failures are rethrown, so the original cause reaches the caller
            // instead of a later null reference.
            try
            {
                System.Reflection.Assembly _assem1= System.Reflection.Assembly.LoadFrom(dllFile);
                // The true argument makes a missing type throw here, which the catch then rethrows.
                Type _subassemType     = _assem1.GetType("Autodesk.SubassemblyComposer.CivilRuntime.Left_Hand_Multi_Track", true);

                // Init methods
                _DrawMethod = _subassemType.GetMethod("Draw"); 
                // GetMethod returns null when no public method has the name. That shows up only
                // when the matching wrapper method is called.
                _GetLogicalNamesMethod = _subassemType.GetMethod("GetLogicalNames"); 
                _GetInputParametersMethod = _subassemType.GetMethod("GetInputParameters"); 
                _GetOutputParametersMethod = _subassemType.GetMethod("GetOutputParameters"); 

                
                // This needs a public parameterless constructor on the proxy type.
                _subassemblyProxy = Activator.CreateInstance(_subassemType);
            }
            catch (Exception)
            {
                throw;
            }
        }

        private static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
        {            
            // The true argument asks for debug information, and the output path makes the compiler
            // write the DLL to disk.
            CompilerParameters _compileParam = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
            _compileParam.GenerateExecutable = false;
            
            using (CSharpCodeProvider _CodeProvider = new CSharpCodeProvider())
            {  
                CompilerResults _results = _CodeProvider.CompileAssemblyFromSource(_compileParam, new string[] { sourceCodes });
                // Every compiler error is joined, each on its own line, into one exception
                // message, so the caller sees all failures at once.
                if (_results.Errors.HasErrors == true)
                {
                    string errors = "";
                    foreach (CompilerError error in _results.Errors)
                        errors += Environment.NewLine + error.ToString();
                    throw new ApplicationException("Failed to compile assembly from source!" + errors);
                }    
            }
        }

        public void Draw()
        {
            // Draw is called on the shared instance with no arguments. An exception thrown inside
            // it arrives wrapped in a TargetInvocationException.
            _DrawMethod.Invoke(_subassemblyProxy, null);      
        }

        public void GetLogicalNames()
        {
            // This works the same way as Draw, routed through the GetLogicalNames method found at
            // load time.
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
