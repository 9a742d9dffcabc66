/*
 * Copies one compiled subassembly DLL from out/ into its own temporary folder, runs
 * out/CadHost.exe under mono on that copy with the sample corridor script piped in, and checks the
 * captured output and the *_Proxy.dll files found beside the copy. The theory runs the host twice
 * for each class and compares the proxy's write time and the two outputs. The two facts call
 * CadHost.Host.Run inside the test process instead. Copy must come first, since every run and
 * every folder check works on the path it returns.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using Xunit;

// The 24 generated subassembly proxies (087 ... 142), each applied by the civil stand-in's corridor
// engine from a CadHost run of out/ with the proxy assembly copied alone into a new folder: the
// first run generates <design>_Proxy.dll beside it from out/ProxyDllTemplate.tpl, compiles and
// loads it, and every call the engine makes reaches the generated class, which forwards it to the
// stand-in runtime for designed subassemblies; a second run loads the same proxy DLL again.
public class ProxyTests
{
    static readonly string Bin = Path.GetDirectoryName(typeof(ProxyTests).Assembly.Location);
    /// <summary>
    /// GetFullPath collapses the three ".." steps taken from the test assembly's folder, so the
    /// paths quoted to mono are absolute.
    /// </summary>
    static readonly string Out = Path.GetFullPath(Path.Combine(Bin, "..", "..", "..", "out"));
    static readonly string Script = File.ReadAllText(Path.Combine(Bin, "samples", "CORRIDORREGION.txt"));

    static string Copy(string className)
    {
        // A fresh GUID-named folder per call ("N" gives 32 hex digits, no hyphens) means the proxy
        // search below sees only files from runs on this copy. It also means File.Copy, which is
        // not told to overwrite, never meets an existing file.
        string folder = Path.Combine(Path.GetTempPath(), "proxy-" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(folder);
        string plugin = Path.Combine(folder, className + ".dll");
        File.Copy(Path.Combine(Out, className + ".dll"), plugin);
        return plugin;
    }

    static string RunCadHost(string plugin, string className)
    {
        // Both paths are quoted so a temp folder with spaces still passes as one argument each.
        ProcessStartInfo start = new ProcessStartInfo("mono", "\"" + Path.Combine(Out, "CadHost.exe") + "\" \"" + plugin + "\"")
        {
            UseShellExecute = false,
            RedirectStandardInput = true,
            RedirectStandardOutput = true,
            StandardOutputEncoding = System.Text.Encoding.UTF8,
        };
        using (Process process = Process.Start(start))
        {
            // The stream is rewrapped with a UTF-8 encoding that writes no byte order mark, so
            // Korean class names arrive as UTF-8 and the first script line starts clean.
            var input = new StreamWriter(process.StandardInput.BaseStream, new System.Text.UTF8Encoding(false));
            // The script is followed by the subassembly's command line and a blank line, the same
            // input the in-process runs give.
            input.Write(Script + "Subassembly." + className + "\n\n");
            // Closing standard input ends the host's input; without it the host could keep waiting
            // for lines and ReadToEnd would not return.
            input.Close();
            // Output is read to the end before WaitForExit, so a full output pipe cannot stall the
            // host while the test waits.
            string output = process.StandardOutput.ReadToEnd();
            process.WaitForExit();
            return output;
        }
    }

    /// <summary>
    /// design is the expected proxy base name. Null, used only for PereuPortuar, skips the name
    /// check, but exactly one proxy must still exist.
    /// </summary>
    [Theory]
    [InlineData("PKTexemple_CaniveauxTypeCS", "7d67667cd3284d3db5348c6e4fcafea3")]
    [InlineData("단선_철도", "c90dc3695c824afd9fd484aefbebc5a4")]
    [InlineData("주행차로_콘크리트", "2872f20a5f71418cb2a90993df068f9a")]
    [InlineData("길어깨5_보차도경계석", "bd19af3534a345d99941b68af3ee6d9e")]
    [InlineData("길어깨7_보차도경계석_보도2", "86f8d2064de543caaaec4c8688dfae7e")]
    [InlineData("복선_철도", "2730cb207b974393ac1f21f9feb0c660")]
    [InlineData("LaneOutsideSuper_SWE", "e2bc81457e204aef96c6ec857c913f21")]
    [InlineData("ShoulderExtendAllBySubbaseSlope_SWE", "e472e10dd6db49e69ab0da974a676599")]
    [InlineData("주행차로_아스콘", "848d038cfd3d4d2aace9fe39eb31ff3d")]
    [InlineData("U형측구", "593e8ed3c7da40849f3b93b577c04286")]
    [InlineData("용수개거", "ee7e9d5c212747a6b1fd757b89d6a5f3")]
    [InlineData("Left_Hand_Multi_Track", "5ae6aebc126b4667b7269e7b492a35a7")]
    [InlineData("PereuRau", "a0135cb14c2f4507876a7f81e4c5d91e")]
    [InlineData("Protectie_Pereu", "27320c6875b54aeea215911385d1a1dc")]
    [InlineData("Dual_RailPlatform", "2767739c9d1842f68f2b4bb55055a98a")]
    [InlineData("ShoulderExtendAll_SWE", "78e7e09af1674dcc8a40cb6ecc6e4859")]
    [InlineData("CaniveauxTypeCS", "b9525394441a4a4dacaa1b8543f7561a")]
    [InlineData("Internal_Multi_Track", "dc28caf553b74e6b9cd42221f84db4bb")]
    [InlineData("PereuPortuar", null)]
    [InlineData("V형측구", "30c2dd0f2e84436c96f545a74b28c186")]
    [InlineData("CaniveauTypeCC1", "632f4fa1b5574460aa34081fea46a609")]
    [InlineData("Tunnel", "560d17eaa44f4474a119538ef85ca0ce")]
    [InlineData("길어깨4_콘크리트다이크", "4e06c5b36e8e46ceb029ad9f9dd144a9")]
    [InlineData("D1길어깨_아스콘", "d950dbd5fa2d42f4bcbdbec317ab51b6")]
    public void TheProxyIsGeneratedLoadedAndForwardsEveryCallThenReused(string className, string design)
    {
        string plugin = Copy(className);
        string first = RunCadHost(plugin, className);
        // Single throws unless the first run left exactly one proxy in the folder.
        string proxy = Directory.GetFiles(Path.GetDirectoryName(plugin), "*_Proxy.dll").Single();
        if (design != null)
            Assert.Equal(design + "_Proxy.dll", Path.GetFileName(proxy));
        // The design expected in each forwarded call's line is cut from the proxy's file name, so
        // the null case is also checked against what was written. For example,
        // 7d67667cd3284d3db5348c6e4fcafea3_Proxy.dll gives 7d67667cd3284d3db5348c6e4fcafea3.
        foreach (string call in new[] { "GetLogicalNames", "GetInputParameters", "GetOutputParameters", "Draw" })
            Assert.Contains(className + "." + call + ": the design " + Path.GetFileName(proxy).Replace("_Proxy.dll", ""), first);
        Assert.Contains("Station 100.000", first);

        // An unchanged write time after the second run shows the proxy was loaded, not generated
        // again.
        DateTime written = File.GetLastWriteTimeUtc(proxy);
        string second = RunCadHost(plugin, className);
        Assert.Equal(written, File.GetLastWriteTimeUtc(proxy));
        Assert.Equal(first, second);
        Directory.Delete(Path.GetDirectoryName(plugin), true);
    }

    [Fact]
    public void AProxyBuiltBeforeIsLoadedWithoutTheTemplateBesideTheHostProgram()
    {
        // The first run (beside out/'s template) builds the proxy; in-process there is no template.
        string plugin = Copy("PKTexemple_CaniveauxTypeCS");
        RunCadHost(plugin, "PKTexemple_CaniveauxTypeCS");
        StringWriter output = new StringWriter();
        // In process, the reader and writer take the place of the pipes, and the test runner is
        // the host program.
        CadHost.Host.Run(new[] { plugin }, new StringReader(Script + "Subassembly.PKTexemple_CaniveauxTypeCS\n\n"), output);
        Assert.Contains("PKTexemple_CaniveauxTypeCS.Draw: the design 7d67667cd3284d3db5348c6e4fcafea3", output.ToString());
        Directory.Delete(Path.GetDirectoryName(plugin), true);
    }

    [Fact]
    public void WithoutTheTemplateBesideTheHostProgramTheProxyTypeFailsToInitialize()
    {
        // In-process the host program is the test runner, which has no ProxyDllTemplate.tpl beside it.
        string plugin = Copy("Tunnel");
        StringWriter output = new StringWriter();
        CadHost.Host.Run(new[] { plugin }, new StringReader(Script + "Subassembly.Tunnel\n\n"), output);
        // The failure comes back as an error line in the output, not as an exception thrown to the
        // test.
        Assert.Contains("; error: System.TypeInitializationException", output.ToString());
        Assert.Empty(Directory.GetFiles(Path.GetDirectoryName(plugin), "*_Proxy.dll"));
        Directory.Delete(Path.GetDirectoryName(plugin), true);
    }
}
