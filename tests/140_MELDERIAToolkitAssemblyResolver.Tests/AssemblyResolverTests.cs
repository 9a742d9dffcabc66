/*
 * Compiles small class libraries with CodeDom into fresh temporary folders and checks that an
 * AssemblyResolver finds them there when Assembly.Load asks for them. Each test registers a
 * folder, loads by full or plain name, and reads the result from the loaded assembly's Location
 * and from the messages the resolver raises through its Log and LogError events. Every assembly
 * name carries a new GUID, so the name is never already loaded in the process and never found by
 * normal probing. The only way it can load is through the resolver, which the using block disposes
 * at the end of each test.
 */
using System;
using System.CodeDom.Compiler;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using Microsoft.CSharp;
using MELDERIA.Toolkit.AssemblyResolver;
using Xunit;

public class AssemblyResolverTests
{
    // Compiles a one-class library into a folder the runtime does not probe.
    static string Compile(string folder, string name, string culture = "")
    {
        Directory.CreateDirectory(folder);
        string path = Path.Combine(folder, name + ".dll");
        // The library is written to disk at path because the tests compare Assembly.Location with
        // this exact file.
        var options = new CompilerParameters { OutputAssembly = path, GenerateInMemory = false };
        CompilerResults r = new CSharpCodeProvider().CompileAssemblyFromSource(options,
            "[assembly: System.Reflection.AssemblyVersion(\"1.0.0.0\")]" +
            "[assembly: System.Reflection.AssemblyCulture(\"" + culture + "\")]" +
            "public class Probe {}");
        // On a failed compile, the compiler's output becomes the assertion message.
        Assert.False(r.Errors.HasErrors, string.Join("\n", r.Output));
        return path;
    }

    static string NewFolder()
    {
        // A GUID in the folder name keeps runs and tests from sharing files.
        return Path.Combine(Path.GetTempPath(), "resolver-" + Guid.NewGuid().ToString("N"));
    }

    [Fact]
    public void ResolvesAnAssemblyFromARegisteredFolderAndLogsIt()
    {
        string dir = NewFolder();
        string name = "Probe" + Guid.NewGuid().ToString("N");
        Compile(dir, name);
        var log = new List<string>();
        using (var resolver = new AssemblyResolver())
        {
            resolver.Log += (s, e) => log.Add(e.Message);
            resolver.AddAssemblyDirectory(new DirectoryInfo(dir));
            // The folder is registered twice on purpose; the check below expects a single "Added
            // Directory" message.
            resolver.AddAssemblyDirectory(new DirectoryInfo(dir));

            Assembly a = Assembly.Load(name + ", Version=1.0.0.0, Culture=neutral, PublicKeyToken=null");

            Assert.Equal(Path.Combine(dir, name + ".dll"), a.Location);
            Assert.Single(log.FindAll(m => m == "Added Directory: " + dir));
            Assert.Contains(log, m => m.StartsWith("Loaded " + name + ","));
            // A request by the plain name (no version, culture or key token) is resolved too.
            string plain = "Probe" + Guid.NewGuid().ToString("N");
            Compile(dir, plain);
            // This name has no version, culture or key token, and the resolver must still match it
            // to the file.
            Assert.Equal(Path.Combine(dir, plain + ".dll"), Assembly.Load(plain).Location);
        }
    }

    [Fact]
    public void ResolvesASatelliteFromTheParentCultureFolder()
    {
        string dir = NewFolder();
        string name = "Probe" + Guid.NewGuid().ToString("N") + ".resources";
        // The satellite is built with culture "en" and placed in an "en" subfolder of the
        // registered folder.
        Compile(Path.Combine(dir, "en"), name, "en");
        using (var resolver = new AssemblyResolver())
        {
            resolver.AddAssemblyDirectory(new DirectoryInfo(dir));

            // The request is for en-AU, so it can only resolve by falling back to the parent
            // culture folder "en".
            Assembly a = Assembly.Load(name + ", Version=1.0.0.0, Culture=en-AU, PublicKeyToken=null");

            Assert.Equal(Path.Combine(dir, "en", name + ".dll"), a.Location);
        }
    }

    [Fact]
    public void LeavesOlderVersionsAndRemovedFoldersUnresolved()
    {
        string dir = NewFolder();
        string name = "Probe" + Guid.NewGuid().ToString("N");
        Compile(dir, name);
        var log = new List<string>();
        var errors = new List<Exception>();
        using (var resolver = new AssemblyResolver())
        {
            resolver.Log += (s, e) => log.Add(e.Message);
            resolver.LogError += (s, e) => errors.Add(e.Exception);
            resolver.AddAssemblyDirectory(new DirectoryInfo(dir));

            Assert.ThrowsAny<IOException>(() => Assembly.Load(name + ", Version=2.0.0.0, Culture=neutral, PublicKeyToken=null"));
            Assert.Contains(log, m => m.StartsWith("Requested Assembly '" + name + ", Version=2.0.0.0") && m.EndsWith("could not be found."));

            Assert.True(resolver.RemoveAssemblyDirectory(new DirectoryInfo(dir)));
            // The second removal returns false because the folder is no longer registered.
            Assert.False(resolver.RemoveAssemblyDirectory(new DirectoryInfo(dir)));
            Assert.ThrowsAny<IOException>(() => Assembly.Load(name + ", Version=1.0.0.0, Culture=neutral, PublicKeyToken=null"));
            Assert.Contains("Removed Directory: " + dir, log);
            // The unresolved requests are reported through Log only, never through LogError.
            Assert.Empty(errors);
        }
    }
}
