/*
 * Keeps a compiled proxy assembly next to the executing assembly and forwards calls to it through
 * reflection. The static constructor rebuilds the proxy from a text template in the application's
 * directory when the proxy is missing or older than the template, then loads it, looks up four
 * methods by name and creates one shared proxy instance. Each public instance method invokes its
 * cached method on that single static proxy, so every instance of this class shares the same proxy
 * state.
 */
namespace Subassembly
{
  using System;
  using System.IO;
  using System.Reflection;
  using System.Linq;
  using System.Windows.Forms;
  using Microsoft.CSharp;
  using System.CodeDom.Compiler;

  internal class Dual_RailPlatform
  {
    private static object _subassemblyProxy;
    private static MethodInfo _DrawMethod;
    private static MethodInfo _GetLogicalNamesMethod;
    private static MethodInfo _GetInputParametersMethod;
    private static MethodInfo _GetOutputParametersMethod;

    static Dual_RailPlatform()
    {
      _subassemblyProxy = null;
      _DrawMethod = null;
      _GetLogicalNamesMethod = null;
      _GetInputParametersMethod = null;
      _GetOutputParametersMethod = null;

      // Optimize, if proxy dll is already created, do not create second time.
      string currentDllDir = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
      string dllFile = Path.Combine(currentDllDir, "2767739c9d1842f68f2b4bb55055a98a_Proxy.dll");

      string procDir = Path.GetDirectoryName(Application.ExecutablePath);
      string templateFile = Path.Combine(procDir, "ProxyDllTemplate.tpl");

      bool bUpdate = false;

      // A missing proxy forces a rebuild.
      if (!File.Exists(dllFile))
      {
        bUpdate = true;
      }
      else
      {
        if (File.Exists(templateFile))
        {
          DateTime dllTime = File.GetLastWriteTime(dllFile);
          DateTime templateTime = File.GetLastWriteTime(templateFile);

          // Rebuilds only when the template was written after the proxy, so an edited template
          // replaces a stale proxy.
          if (dllTime < templateTime)
            bUpdate = true;
        }
        else
        {
          // With no template present, the existing proxy is loaded as it stands and compilation is
          // skipped.
          InitializeMethods(dllFile);
          return;
        }
      }

      if (bUpdate)
      {
        // We'll build the new dll file.
        string txtSourceCodes = File.ReadAllText(templateFile);
        // Fills the template's placeholders with this class name, the resource name and the
        // version before compiling.
        txtSourceCodes = txtSourceCodes.Replace("%SubassemblyClassName_Proxy%", "Dual_RailPlatform");
        txtSourceCodes = txtSourceCodes.Replace("%XamlFileName_Proxy%", "2767739c9d1842f68f2b4bb55055a98a");
        txtSourceCodes = txtSourceCodes.Replace("%Version_Proxy%", "12.0.842.0");

        string dll0 = "System.Windows.Forms.dll";
        string dll1 = "Microsoft.CSharp.dll";
        string dll2 = "System.dll";

        string[] referencedDlls = new string[] { dll0, dll1, dll2 };

        if (File.Exists(dllFile))
        {
          // Removes the old proxy so the compiler writes a fresh file to the same path.
          File.Delete(dllFile);
        }

        CompileCodes(txtSourceCodes, referencedDlls, dllFile);
      }

      InitializeMethods(dllFile);
    }

    private static void InitializeMethods(string dllFile)
    {
      try
      {
        Assembly a = Assembly.LoadFrom(dllFile);

        // The true argument makes a missing type throw instead of returning null.
        Type t = a.GetType("Autodesk.SubassemblyComposer.CivilRuntime.Dual_RailPlatform", true);
        // GetMethod looks up public methods by name and returns null when none matches.
        _DrawMethod = t.GetMethod("Draw");
        _GetLogicalNamesMethod = t.GetMethod("GetLogicalNames");
        _GetInputParametersMethod = t.GetMethod("GetInputParameters");
        _GetOutputParametersMethod = t.GetMethod("GetOutputParameters");

        _subassemblyProxy = Activator.CreateInstance(t);
      }
      catch (Exception)
      {
        throw;
      }
    }

    private static void CompileCodes(string sourceCodes, string[] assembliesReferenced, string outputDLLPath)
    {
      // The third argument asks the compiler to include debug information.
      CompilerParameters option = new CompilerParameters(assembliesReferenced, outputDLLPath, true);
      option.GenerateExecutable = false;

      using (var codeDomProvider = new CSharpCodeProvider())
      {
        CompilerResults results = codeDomProvider.CompileAssemblyFromSource(option, new string[] { sourceCodes });

        if (results.Errors.HasErrors)
        {
          // Joins every compiler error, one per line, into the exception message.
          throw new ApplicationException("Failed to compile assembly from source!" + Environment.NewLine + string.Join(Environment.NewLine, results.Errors.Cast<CompilerError>().Select(e => e.ToString())));
        }
      }
    }

    public void Draw()
    {
      // Passes no arguments and discards any return value, so the proxy method must take no
      // parameters.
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
