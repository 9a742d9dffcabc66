using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using C3DFraHelp;
using CadHost;
using Xunit;

// C3DFraHelpPdf hands the kit's PDF in the Documents folder ($HOME under Mono) to Process.Start.
// Mono reads $HOME once, when it starts, so each test starts CadHost with the plug-in and a
// temporary home of its own. Mono runs an executable file itself, so the test puts a script there
// under the PDF's name that records its path.
public class HelpPdfTests : IDisposable
{
    readonly string home = Path.Combine(Path.GetTempPath(), "c3dfrahelp-" + Guid.NewGuid().ToString("N"));
    readonly string kit, pdf;

    public HelpPdfTests()
    {
        kit = Path.Combine(home, "France Content Kit for Autodesk Civil 3D 2024 Documentation");
        pdf = Path.Combine(kit, "Country Kit 2024 Documentation France.pdf");
        Directory.CreateDirectory(home);
    }

    public void Dispose()
    {
        Directory.Delete(home, true);
    }

    string Run()
    {
        var start = new ProcessStartInfo("mono", "\"" + typeof(Host).Assembly.Location + "\" \"" + typeof(Commands).Assembly.Location + "\"")
        {
            UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true
        };
        start.EnvironmentVariables["HOME"] = home;
        using (Process host = Process.Start(start))
        {
            host.StandardInput.WriteLine("C3DFraHelpPdf");
            host.StandardInput.Close();
            string output = host.StandardOutput.ReadToEnd();
            host.WaitForExit();
            return output;
        }
    }

    [Fact]
    public void OpensTheKitPdfInTheDocumentsFolder()
    {
        string opened = Path.Combine(home, "opened.txt");
        Directory.CreateDirectory(kit);
        File.WriteAllText(pdf, "#!/bin/sh\necho \"$0\" > '" + opened + "'\n");
        Process.Start("chmod", "+x '" + pdf + "'").WaitForExit();
        Assert.DoesNotContain("error", Run());
        for (int waited = 0; waited < 10000 && !File.Exists(opened); waited += 100)
            Thread.Sleep(100);
        Thread.Sleep(100);
        Assert.Equal(pdf, File.ReadAllText(opened).Trim());
    }

    [Fact]
    public void AMissingPdfEndsTheCommandWithTheFileNotFoundError()
    {
        Assert.Contains("; error: System.ComponentModel.Win32Exception", Run());
    }
}
