/*
 * Checks that FilerUtil.CreateWorkingFile makes a writable working copy of a workflow's files. A
 * .xoml that names the Services assembly gets a copy at its own path plus .bak, and that copy
 * names the PlatformDependentServices assembly instead. The .rules file's working copy keeps the
 * same bytes. A second open overwrites a read-only copy, and a missing source gives null.
 */
using System;
using System.IO;
using Autodesk.Gis.Map.Workflow.Services;
using Xunit;

public class FilerUtilTests
{
    const string Services2010 = "clr-namespace:Autodesk.Gis.Map.Workflow.ComponentModel;Assembly=Autodesk.Map.Workflow.Services";
    const string PlatformServices = "clr-namespace:Autodesk.Gis.Map.Workflow.ComponentModel;Assembly=Autodesk.Map.Workflow.PlatformDependentServices";

    static string TempFolder()
    {
        // Each call makes a new GUID-named folder, so runs never share files.
        string folder = Path.Combine(Path.GetTempPath(), "071-" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(folder);
        return folder;
    }

    [Fact]
    public void OpeningA2010WorkflowMakesAWorkingCopyThatNamesThePlatformServices()
    {
        string folder = TempFolder();
        string xoml = Path.Combine(folder, "Roads.xoml");
        File.WriteAllText(xoml, "<ns0:MapSequentialWorkflow x:Name=\"Roads\" xmlns:ns0=\"" + Services2010 + "\" />");
        string rules = FilerUtil.GetRulesFileName(xoml);
        // The rules copy is compared byte for byte below, so every byte must survive, the leading
        // ones included.
        byte[] rulesBytes = { 0xEF, 0xBB, 0xBF, (byte)'<', (byte)'R', (byte)'/', (byte)'>' };
        File.WriteAllBytes(rules, rulesBytes);
        // The source is read-only so the test can show that the working copy does not inherit the
        // attribute.
        File.SetAttributes(xoml, FileAttributes.ReadOnly);

        string working = FilerUtil.CreateWorkingFile(xoml);
        string workingRules = FilerUtil.CreateWorkingFile(rules);

        Assert.Equal(xoml + ".bak", working);
        Assert.Equal(Path.Combine(folder, "Roads.rules"), rules);
        string content = File.ReadAllText(working);
        Assert.Contains(PlatformServices, content);
        // The closing quote makes this match the old name only as a complete attribute value.
        Assert.DoesNotContain(Services2010 + "\"", content);
        Assert.False(File.GetAttributes(working).HasFlag(FileAttributes.ReadOnly));
        Assert.Equal(rulesBytes, File.ReadAllBytes(workingRules));
        // A name that is already a working copy maps to itself.
        Assert.Equal(working, FilerUtil.GetWorkingFileName(working));

        // Opening again overwrites the earlier working copy.
        File.SetAttributes(working, FileAttributes.ReadOnly);
        Assert.Equal(working, FilerUtil.CreateWorkingFile(xoml));
        // A source file that does not exist gives null, not a path.
        Assert.Null(FilerUtil.CreateWorkingFile(Path.Combine(folder, "Missing.xoml")));
    }
}
