using System.Collections.Generic;
using System.IO;
using Autodesk.AutoCAD.Ribbon;
using Autodesk.Civil.ContextTabRules;
using Autodesk.Windows;
using CadHost;
using Xunit;

// The ribbon's contextual-tab rules, run as the ribbon runs them: CadHost's CONTEXTRULE calls a
// forwarder rule with the pickfirst set (PICKFIRST) of a drawing built by samples/Drawing.txt,
// and the forwarder hands it on to AeccWindows' ContextRuleHelpers. Handles of Drawing.txt:
// 100-103 alignments (centerline, offset, curb return, utility), 104 curb return and 105 offset
// profile, 106 corridor, 107/108 intersections on 106 (107: region 102/104, road left 101/105;
// 108: road right 101), 109/10A assemblies, 10B (polyline only)/10C subassemblies of 109, 10D of
// 10A, 10E of none, 10F/110 networks, 111/112 parts of 10F, 113 of 110, 114 interference of 110
// and 10F, 115 profile view part of 113, 116 mass haul line of view 117, 118 another line,
// 119/11A sample line groups, 11B/11C lines of 119, 11D of 11A, 11E section of 11B, 11F section
// view of 11B, 120/121 view frame groups, 122 frame and 123 match line of 120, 124 frame of 121,
// 125/126 profile views, 127 label and 128 label group on 125, 129 label on 126, 12A survey and
// 12B plain COGO point, 12C civil and 12D other point cloud, 12E part projected into 125,
// 12F reference alignment.
public class ContextTabRuleTests
{
    static readonly string Plugin = typeof(ContextTabRuleForwarder).Assembly.Location;
    static readonly string Drawing = Path.Combine(Path.GetDirectoryName(Plugin), "..", "samples", "Drawing.txt");

    /// <summary>Each check is "handles|Rule|answer to each further prompt"; returns what each rule gave.</summary>
    static List<string> Rules(params string[] checks)
    {
        string script = File.ReadAllText(Drawing);
        foreach (string check in checks)
        {
            string[] parts = check.Split('|');
            script += "PICKFIRST\n" + parts[0] + "\nCONTEXTRULE\n" + typeof(ContextTabRuleForwarder).FullName + "." + string.Join("\n", parts, 1, parts.Length - 1) + "\n";
        }
        var output = new StringWriter();
        Host.Run(new[] { Plugin }, new StringReader(script), output);
        var results = new List<string>();
        foreach (string line in output.ToString().Split('\n'))
            if (results.Count < checks.Length && line.StartsWith(checks[results.Count].Split('|')[1] + ": "))
                results.Add(line.Substring(line.IndexOf(": ") + 2).Trim());
        return results;
    }

    [Fact]
    public void AlignmentRulesTellTheAlignmentTypeOfTheWholeSelection()
    {
        Assert.Equal(new[] { "True", "True", "False", "False", "True", "True", "True" }, Rules(
            "100|HasActiveDocument", "100|IsCenterLineAlignment", "100 101|IsCenterLineAlignment", "100 106|IsCenterLineAlignment",
            "101|IsOffsetAlignment", "102|IsCurbReturnAlignment", "103|IsMiscAlignment"));
    }

    [Fact]
    public void IntersectionRulesCountTheIntersectionsAnObjectBelongsTo()
    {
        Assert.Equal(new[] { "True", "False", "True", "True", "True", "True", "False" }, Rules(
            "101|BelongsToMoreThanOneIX", "101|BelongsToOnlyOneIX", "102|BelongsToOnlyOneIX", "104|BelongsToOnlyOneIX",
            "105|BelongsToOnlyOneIX", "106|BelongsToMoreThanOneIX", "100|BelongsToOnlyOneIX"));
    }

    [Fact]
    public void ClassRulesMatchDerivedClassesButKeepLabelsOutOfLabelGroups()
    {
        const string Label = "Autodesk.Civil.DatabaseServices.Label,CivilHost", LabelGroup = "Autodesk.Civil.DatabaseServices.LabelGroup,CivilHost";
        Assert.Equal(new[] { "False", "True", "True", "False", "True", "False" }, Rules(
            "127 128|ContainsOnlyWithDerivedClass|" + LabelGroup, "127 128|ContainsOnlyWithDerivedClass|" + Label + " " + LabelGroup,
            "127|ContainsOnlyWithDerivedClassMgd|" + LabelGroup, "127|ContainsOnlyWithoutDerivedClassMgd|" + LabelGroup,
            "100 101|IsSameSectionType", "100 104|IsSameSectionType"));
    }

    [Fact]
    public void SubassemblyRulesFollowTheirAssembly()
    {
        Assert.Equal(new[] { "True", "False", "True", "False", "False", "True", "False", "True", "False" }, Rules(
            "10B 10C|ContainsSubassembliesOfSameAssembly|False", "10B 10C|ContainsSubassembliesOfSameAssembly|True",
            "10B 10C 109|ContainsSubassembliesOfSameAssembly|True", "10B 10C 109|ContainsSubassembliesOfSameAssembly|False",
            "10C 10D|ContainsSubassembliesOfSameAssembly|False", "10B|HasParentAssembly", "10E|HasParentAssembly",
            "10B|IsFromPolyline", "10C|IsFromPolyline"));
    }

    [Fact]
    public void GroupRulesWantOneNetworkViewGroupOrView()
    {
        Assert.Equal(new[] { "True", "False", "True", "True", "False", "True", "False", "True", "False", "False", "True", "False", "True", "False" }, Rules(
            "111 112|IsInSameNetwork", "111 113|IsInSameNetwork", "114 111|IsInSameNetwork", "115 113|IsInSameNetwork", "115 112|IsInSameNetwork",
            "11B 11C|IsSLinSLG", "11B 11D|IsSLinSLG", "122 123|IsInSameVFG", "122 124|IsInSameVFG", "120 121|IsInSameVFG",
            "127 128 125|IsInSameView", "127 129|IsInSameView", "127 128|ContainsOnlyLabels", "127 125|ContainsOnlyLabels"));
    }

    [Fact]
    public void PickfirstRulesReadTheImpliedSelection()
    {
        Assert.Equal(new[] { "True", "False", "True", "True", "False", "False" }, Rules(
            "116 117|IsMHLinthisMHV", "117 118|IsMHLinthisMHV", "11E 11F|IsSectionInTheView",
            "12E|ContainsOnlyProfileProjectionEnts", "12E|ContainsOnlySectionProjectionEnts", "12E 111|ContainsOnlyProfileProjectionEnts"));
    }

    [Fact]
    public void PointAndReferenceRulesReadTheObjectsFlags()
    {
        Assert.Equal(new[] { "True", "False", "True", "False", "True", "False" }, Rules(
            "12A|IsSurveyPoint", "12A 12B|IsSurveyPoint", "12C|IsC3DPointCloud", "12D|IsC3DPointCloud",
            "12F|ContainsOnlyReferenceEnts", "12F 100|ContainsOnlyReferenceEnts"));
    }

    [Fact]
    public void IsTabVisibleAsksTheRibbon()
    {
        Rules();
        RibbonServices.RibbonPaletteSet.RibbonControl.Tabs.Add(new RibbonTab { Id = "Shown" });
        RibbonServices.RibbonPaletteSet.RibbonControl.Tabs.Add(new RibbonTab { Id = "Hidden", IsVisible = false });
        Assert.True(ContextTabRuleForwarder.IsTabVisible("Shown"));
        Assert.False(ContextTabRuleForwarder.IsTabVisible("Hidden"));
        Assert.False(ContextTabRuleForwarder.IsTabVisible("Missing"));
    }
}
