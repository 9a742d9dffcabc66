using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using C3DFraHelp;
using CadHost;
using Xunit;

// C3DFraHelpPdf hands the kit's PDF in the Documents folder to Process.Start. Mono runs an
// executable file itself, so the test puts a script there under the PDF's name that records its path.
public class HelpPdfTests
{
    static readonly string Kit = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal),
        "France Content Kit for Autodesk Civil 3D 2024 Documentation");
    static readonly string Pdf = Path.Combine(Kit, "Country Kit 2024 Documentation France.pdf");

    static string Run()
    {
        var output = new StringWriter();
        Host.Run(new[] { typeof(Commands).Assembly.Location }, new StringReader("C3DFraHelpPdf\n"), output);
        return output.ToString();
    }

    [Fact]
    public void OpensTheKitPdfInTheDocumentsFolder()
    {
        string opened = Path.Combine(Path.GetTempPath(), "c3dfrahelp-" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(Kit);
        try
        {
            File.WriteAllText(Pdf, "#!/bin/sh\necho \"$0\" > '" + opened + "'\n");
            Process.Start("chmod", "+x '" + Pdf + "'").WaitForExit();
            Assert.DoesNotContain("error", Run());
            for (int waited = 0; waited < 10000 && !File.Exists(opened); waited += 100)
                Thread.Sleep(100);
            Thread.Sleep(100);
            Assert.Equal(Pdf, File.ReadAllText(opened).Trim());
        }
        finally
        {
            Directory.Delete(Kit, true);
            File.Delete(opened);
        }
    }

    [Fact]
    public void AMissingPdfEndsTheCommandWithTheFileNotFoundError()
    {
        Assert.False(File.Exists(Pdf));
        Assert.Contains("; error: System.ComponentModel.Win32Exception", Run());
    }
}
