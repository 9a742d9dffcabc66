/*
 * Checks that a search typed at the toolbar's command opens the local help page in a browser
 * program found on PATH. The constructor writes a shell script named iexplore.exe that records its
 * arguments in started.txt and puts its folder first on PATH. It also writes the help settings
 * under the product registry key. Dispose removes the key tree, restores PATH and deletes the
 * folder. Started waits for the record file and returns the recorded URL, or null when no program
 * was started.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using Autodesk.Map.InfoCenter.InfoToolBar;
using CadHost;
using Microsoft.Win32;
using Xunit;

// The search box of the InfoCenter toolbar is typed into with the host's INFOCENTERSEARCH command.
// The CAD program's help settings are put in the registry key the stand-in names, and a program
// called iexplore.exe on PATH records the URL it is started with.
public class InfoCenterSearchTests : IDisposable
{
    const string ProductKey = @"SOFTWARE\Quadator\CadHost";
    readonly string folder = Path.Combine(Path.GetTempPath(), "infocenter-" + Guid.NewGuid().ToString("N"));
    readonly string started;
    /// <summary>
    /// PATH is captured when the test object is built, so Dispose can put it back after the
    /// constructor changes it.
    /// </summary>
    readonly string path = Environment.GetEnvironmentVariable("PATH");

    public InfoCenterSearchTests()
    {
        Directory.CreateDirectory(folder);
        started = Path.Combine(folder, "started.txt");
        string browser = Path.Combine(folder, "iexplore.exe");
        File.WriteAllText(browser, "#!/bin/sh\necho \"$@\" > '" + started + "'\n");
        // The script must be executable to be started as a program, and WaitForExit makes sure it
        // is before any search runs.
        Process.Start("chmod", "+x '" + browser + "'").WaitForExit();
        // Putting the folder first makes this script the one found under that name.
        Environment.SetEnvironmentVariable("PATH", folder + Path.PathSeparator + path);

        RegistryKey product = Registry.LocalMachine.CreateSubKey(ProductKey);
        product.SetValue("HelpBaseURL", "http://help.invalid/");
        product.SetValue("LangAbbrev", "enu");
        RegistryKey help = product.CreateSubKey(@"CadManagerControl\Help");
        help.SetValue("LocalHelpPath", "/opt/help");
        help.SetValue("EnableOnlineHelp", 0);
    }

    public void Dispose()
    {
        Registry.LocalMachine.DeleteSubKeyTree(@"SOFTWARE\Quadator");
        Environment.SetEnvironmentVariable("PATH", path);
        Directory.Delete(folder, true);
    }

    static void Search(string query)
    {
        Host.Run(new[] { typeof(AutoCadSearch).Assembly.Location }, new StringReader("INFOCENTERSEARCH\n" + query + "\n"), new StringWriter());
    }

    string Started(int milliseconds)
    {
        // Polls in 100 ms steps until the file appears or the limit passes; 10000 allows at most
        // 100 waits.
        for (int waited = 0; waited < milliseconds && !File.Exists(started); waited += 100)
            Thread.Sleep(100);
        // The extra wait gives the script time to finish writing once the file exists.
        Thread.Sleep(100);
        return File.Exists(started) ? File.ReadAllText(started).Trim() : null;
    }

    [Fact]
    public void ASearchOpensTheLocalHelpPageWithTheEscapedQuery()
    {
        Search("layer & block");
        // The space becomes %20 and the ampersand %26, so the query cannot split into further URL
        // parameters.
        Assert.Equal("file:///opt/help/quadator-search.html?query=layer%20%26%20block", Started(10000));
    }

    [Fact]
    public void AnEmptySearchOrOneWithoutTheOnlineHelpSettingOpensNothing()
    {
        Search("");
        // The second search runs with EnableOnlineHelp removed, so neither search may start the
        // browser; 1500 ms is allowed for a launch to show up.
        Registry.LocalMachine.OpenSubKey(ProductKey + @"\CadManagerControl\Help", true).DeleteValue("EnableOnlineHelp");
        Search("layer");
        Assert.Null(Started(1500));
    }
}
