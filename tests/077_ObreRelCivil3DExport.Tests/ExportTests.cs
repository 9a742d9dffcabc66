/*
 * Runs the ObreRel export commands inside CadHost from a sample script and plays the user's part
 * on each window that shows. Run hooks Application.Idle so that on every idle pass the drive
 * callback sees each visible form. Because the same form comes back on many passes, each driver
 * keeps flags or a step counter. Exporter gives the usual sequence: record the selector tree,
 * apply a test's change, click Export, answer the save dialog with File3D, count and close message
 * boxes, then close the window. Results are read back from File3D with VesperData, or from the
 * debug digger's tree.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using CadHost;
using ObreRel.Civil3D.Export;
using ObreRel.Data.Vesper;
using Xunit;

// Drawing.txt makes surface Ground (five points, four triangles), corridor Road (CL, and EOP 3.5 to
// either side, every 25 along a 100-long baseline), COGO points P1 and P2 (TREE) and P3 (POLE) and
// point group Trees (TREE*). The commands run through CadHost's loading and dispatch; each test
// drives the windows as a user would.
public class ExportTests
{
    /// <summary>
    /// Host.Run loads this assembly, and its folder holds the samples and the .config that
    /// RunWithSettings edits.
    /// </summary>
    static readonly string Plugin = typeof(Commands).Assembly.Location;
    static readonly string Bin = Path.GetDirectoryName(Plugin);
    static readonly string File3D = Path.Combine(Path.GetTempPath(), "vsp3dexport-test.vsp3d");

    static string Sample(string name)
    {
        // Every script starts with the shared Drawing.txt, so each test works on the same drawing
        // before its own commands run.
        return File.ReadAllText(Path.Combine(Bin, "samples", "Drawing.txt")) + File.ReadAllText(Path.Combine(Bin, "samples", name));
    }

    /// <summary>
    /// Single makes a missing or duplicated control name fail the test rather than quietly picking
    /// one.
    /// </summary>
    static T Find<T>(Control form, string name) where T : Control { return (T)form.Controls.Find(name, true).Single(); }

    /// <summary>Clicks once the current idle handling is over, as a user's click arrives.</summary>
    static void Click(Button button) { button.BeginInvoke(new Action(button.PerformClick)); }

    /// <summary>Runs the script; while it runs, drive sees each visible form. Returns the output.</summary>
    static string Run(string script, Action<Form> drive)
    {
        StringWriter output = new StringWriter();
        EventHandler user = (s, e) =>
        {
            // ToList takes a snapshot first, because drive may close forms or open new ones while
            // the loop runs.
            foreach (Form form in System.Windows.Forms.Application.OpenForms.Cast<Form>().Where(f => f.Visible).ToList())
                drive(form);
        };
        System.Windows.Forms.Application.Idle += user;
        // Host.Run returns only when the script ends. The handler is removed in finally so that a
        // failing run leaves no hook behind for later tests.
        try { Host.Run(new[] { Plugin }, new StringReader(script), output); }
        finally { System.Windows.Forms.Application.Idle -= user; }
        return output.ToString();
    }

    /// <summary>Sets the tree's texts aside, clicks Export, answers the save dialog with the file
    /// and closes the window once the export is over; message boxes are counted and closed.</summary>
    static Action<Form> Exporter(List<string> tree, Action<Form> setUp, List<string> messages)
    {
        // clicked limits the setup and the Export click to the first pass. Later passes over the
        // same ExportForm reach the close branch instead.
        bool clicked = false;
        return form =>
        {
            if (form is ExportForm && !clicked)
            {
                clicked = true;
                foreach (TreeNode node in Find<TreeView>(form, "tvSelector").Nodes)
                    Flatten(node, tree);
                setUp(form);
                Click(Find<Button>(form, "btnExport"));
            }
            else if (form is ExportForm && (Find<Button>(form, "btnCancel").Text == "ExpFormBtnClose" || messages.Count > 0))
                form.Close();
            else if (form.Text == "OFDExportFile")
            {
                // The dialog's name box is the one combo box whose text already ends in .vsp3d.
                // Its text is replaced with the full test path.
                form.Controls.OfType<ComboBox>().Single(c => c.Text.EndsWith(".vsp3d")).Text = File3D;
                Click(form.Controls.OfType<Button>().Single(b => b.Text == "Save"));
            }
            else if (form.GetType().Name == "MessageBoxForm")
            {
                // Captions are recorded so tests can assert exactly which warnings appeared, or
                // that none did.
                messages.Add(form.Text);
                form.Close();
            }
        };
    }

    /// <summary>
    /// Depth-first, parent before children, so the list follows the tree's display order.
    /// </summary>
    static void Flatten(TreeNode node, List<string> names)
    {
        names.Add(node.Text);
        foreach (TreeNode child in node.Nodes)
            Flatten(child, names);
    }

    [Fact]
    public void ExportWritesTheSurfaceTheCorridorAndThePointGroupToTheFile()
    {
        // Deleting the file first keeps a file from an earlier run from satisfying the checks.
        File.Delete(File3D);
        List<string> tree = new List<string>(), messages = new List<string>();
        try
        {
            Run(Sample("VSP3DExport.txt"), Exporter(tree, form => { }, messages));
            // The category nodes show resource keys, and the elements show their drawing names, in
            // the order corridors, point groups, surfaces.
            Assert.Equal(new[] { "Drawing1", "TreeNodeCorridorsName", "Road", "TreeNodePointGroupsName", "Trees", "TreeNodeSurfacesName", "Ground" }, tree);
            Assert.Empty(messages);

            VesperData data = new VesperData();
            data.Scan(File3D);
            data.ReadSelected();

            VesperTriangleMesh ground = data.Elements.OfType<VesperTriangleMesh>().Single(m => m.Name == "Ground");
            Assert.Equal(4, ground.Faces.Count);
            // The surface faces use material 1, and the corridor mesh below uses 2.
            Assert.Equal(1, ground.Faces[0].MaterialId);

            VesperCivil3DPointGroup trees = data.Elements.OfType<VesperCivil3DPointGroup>().Single();
            Assert.Equal("Trees", trees.Name);
            // Only P1 and P2 match the group's TREE* filter; P3 is a POLE.
            Assert.Equal(new[] { "P1", "P2" }, trees.Points.Select(p => p.Name));

            // Five knots, one for each of the baseline's stations 0, 25, 50, 75 and 100.
            Assert.Equal(5, data.Elements.OfType<VesperShape>().Single(s => s.Name == "Road,BL0").Splines.Single().Knots.Count);
            // Four intervals of two lanes, two triangles each, in the Top link's material.
            VesperTriangleMesh road = data.Elements.OfType<VesperTriangleMesh>().Single(m => m.Name.StartsWith("Road"));
            Assert.Equal(16, road.Faces.Count);
            Assert.All(road.Faces, f => Assert.Equal(2, f.MaterialId));
        }
        finally { File.Delete(File3D); }
    }

    /// <summary>
    /// Depth-first search that returns the first node with this text, or null when no node anywhere
    /// below has it.
    /// </summary>
    static TreeNode Node(TreeNodeCollection nodes, string text)
    {
        foreach (TreeNode node in nodes)
        {
            TreeNode found = node.Text == text ? node : Node(node.Nodes, text);
            if (found != null)
                return found;
        }
        return null;
    }

    [Fact]
    public void AnElementUncheckedAfterTheSaveDialogWasCancelledIsNotExported()
    {
        File.Delete(File3D);
        List<string> messages = new List<string>();
        // The second Export unchecks the point group first, as a click on its box does.
        Action<Form> export = Exporter(new List<string>(), form => Node(Find<TreeView>(form, "tvSelector").Nodes, "Trees").StateImageIndex = 1, messages);
        // step tracks the stages. 0 means Export is not yet clicked, 1 waits for the save dialog,
        // and 2 has cancelled it and waits until it is gone. 3 hands every later form to export,
        // which checks the box and exports again.
        int step = 0;
        try
        {
            Run(Sample("VSP3DExport.txt"), form =>
            {
                if (form is ExportForm && step == 0)
                {
                    step = 1;
                    Click(Find<Button>(form, "btnExport"));
                }
                else if (form.Text == "OFDExportFile" && step == 1)
                {
                    step = 2;
                    Click(form.Controls.OfType<Button>().Single(b => b.Text == "Cancel"));
                }
                else if (step == 3 || (step == 2 && !System.Windows.Forms.Application.OpenForms.Cast<Form>().Any(f => f.Text == "OFDExportFile")))
                {
                    step = 3;
                    export(form);
                }
            });
            // Reaching 3 shows that the cancel path really ran before the second export.
            Assert.Equal(3, step);
            Assert.Empty(messages);

            VesperData data = new VesperData();
            data.Scan(File3D);
            data.ReadSelected();
            Assert.Single(data.Elements.OfType<VesperTriangleMesh>(), m => m.Name == "Ground");
            // No point group in the file shows that the change made after the cancelled attempt
            // was honoured.
            Assert.Empty(data.Elements.OfType<VesperCivil3DPointGroup>());
        }
        finally { File.Delete(File3D); }
    }

    [Fact]
    public void ExportWithoutALinkCodeFilterWarnsAndWritesNothing()
    {
        File.Delete(File3D);
        List<string> messages = new List<string>();
        // An empty top link code blocks the export with a warning box. Exporter counts the box,
        // then closes the window because a message is present.
        Run(Sample("VSP3DExport.txt"), Exporter(new List<string>(), form => Find<TextBox>(form, "tbTopCorridorCode").Text = "", messages));
        Assert.Equal(new[] { "ErrMissingCorridorCodeCaption" }, messages);
        Assert.False(File.Exists(File3D));
    }

    [Fact]
    public void TheMacroSendsTheExportCommandToTheCommandLine()
    {
        bool shown = false;
        string output = Run(Sample("NETRUN.txt"), form =>
        {
            if (form is ExportForm)
            {
                shown = true;
                form.Close();
            }
        });
        Assert.True(shown);
        // Carriage returns are removed so the check holds whichever line ending the host writes.
        Assert.Contains("Command: NETRUN\nMethod: ObreRel.Civil3D.Export.Commands.VSP3DExportMacro\nCommand: VSP3DExport\n", output.Replace("\r", ""));
    }

    /// <summary>Runs the script with the exporter's settings changed as given (key, value).</summary>
    static string RunWithSettings(string script, Action<Form> drive, params string[] settings)
    {
        // The plugin's own .config next to the assembly is what the exporter reads its switches
        // from.
        string config = Plugin + ".config";
        string original = File.ReadAllText(config);
        try
        {
            string changed = original;
            for (int i = 0; i < settings.Length; i += 2)
                changed = changed.Replace("\"" + settings[i] + "\" value=\"false\"", "\"" + settings[i] + "\" value=\"" + settings[i + 1] + "\"");
            // The edited file is restored in finally, even when the run throws.
            File.WriteAllText(config, changed);
            return Run(script, drive);
        }
        finally { File.WriteAllText(config, original); }
    }

    /// <summary>Runs VSP3DDigger with the debug switches set as given; true when the digger opened.</summary>
    static bool Digger(string debugMode, string debugDigger)
    {
        bool shown = false;
        RunWithSettings(Sample("VSP3DDigger.txt"), form =>
        {
            if (form is DebugForm)
            {
                shown = true;
                form.Close();
            }
        }, "DebugMode", debugMode, "DebugDigger", debugDigger);
        return shown;
    }

    [Fact]
    public void TheDiggerOpensOnlyWhenDebugModeAndDebugDiggerAreSet()
    {
        // Of the four combinations, only both switches set to true opens the digger.
        Assert.False(Digger("false", "false"));
        Assert.False(Digger("true", "false"));
        Assert.False(Digger("false", "true"));
        Assert.True(Digger("true", "true"));
    }

    /// <summary>Types the file into a file dialog's name box and presses its button.</summary>
    static void Answer(Form dialog, string file)
    {
        // Only exact ComboBox instances count, and the second of them is the file name box in both
        // the save and load dialogs.
        dialog.Controls.OfType<ComboBox>().Where(c => c.GetType() == typeof(ComboBox)).ElementAt(1).Text = file;
        Click(dialog.Controls.OfType<Button>().Single(b => b.Text == "Save" || b.Text == "Open"));
    }

    [Fact]
    public void TheDiggerShownByAnExportSavesTheExtractedDataAndLoadsItBack()
    {
        string container = Path.Combine(Path.GetTempPath(), "vsp3dexport-test.exco");
        File.Delete(File3D);
        File.Delete(container);
        List<string> messages = new List<string>();
        List<object> extracted = new List<object>(), loaded = new List<object>();
        Action<Form> export = Exporter(new List<string>(), form => { }, messages);
        // step runs from 0 to 4. 0 waits for the digger, 1 has clicked Save, 2 has clicked Load, 3
        // has answered the load dialog, and 4 has read the reloaded tree.
        int step = 0;
        try
        {
            RunWithSettings(Sample("VSP3DExport.txt"), form =>
            {
                DebugForm digger = form as DebugForm;
                if (digger != null && step == 0)
                {
                    step = 1;
                    // The Tags under the first tree node are the extracted element objects. They
                    // are kept to tell when the tree has been refilled from the file.
                    extracted.AddRange(Find<TreeView>(digger, "tvElements").Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Tag));
                    // The menu items are private fields, so they are reached by reflection.
                    // BeginInvoke runs the click after this idle pass, as a user's click would.
                    ToolStripMenuItem save = (ToolStripMenuItem)typeof(DebugForm).GetField("tsmiSaveExportContainer", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).GetValue(digger);
                    digger.BeginInvoke(new Action(save.PerformClick));
                }
                else if (form.Text == "Save Export Container")
                    Answer(form, container);
                else if (digger != null && step == 1 && File.Exists(container))
                {
                    step = 2;
                    ToolStripMenuItem load = (ToolStripMenuItem)typeof(DebugForm).GetField("tsmiLoadExportContainer", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).GetValue(digger);
                    digger.BeginInvoke(new Action(load.PerformClick));
                }
                else if (form.Text == "Load Export Container")
                {
                    step = 3;
                    Answer(form, container);
                }
                else if (digger != null && step == 3 && !extracted.Contains(Find<TreeView>(digger, "tvElements").Nodes[0].Nodes[0].Tag))
                {
                    // The tree now shows the elements read from the file.
                    step = 4;
                    loaded.AddRange(Find<TreeView>(digger, "tvElements").Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Tag));
                    digger.Close();
                }
                else
                    export(form);
            }, "DebugMode", "true", "DebugDigger", "true", "DebugDiggerModal", "true");
            Assert.Equal(4, step);
            // Elements load back in the order corridor, surface, point group.
            Assert.Equal(new[] { "Road", "Ground", "Trees" }, loaded.Cast<ExportElement>().Select(e => e.Name));
            ExportCorridor road = (ExportCorridor)loaded[0];
            ExportBaseLineRegion region = road.BaseLines.Single().Regions.Single();
            Assert.Equal(new[] { 0.0, 25, 50, 75, 100 }, region.SortedStations);
            // The second applied assembly's second subassembly is the left side, given at station
            // 25 below.
            ExportAppliedSubAssembly left = region.AppliedAssemblies.AppliedAssemblies[1].AppliedSubassemblies.AppliedSubAssemblies[1];
            Assert.Equal("Road Assembly - (Left)", left.SubAssemblyDbEntity.Name);
            Assert.Same(road.BaseLines[0], left.BaselineHookedTo);
            // Read as station, offset and elevation: 25 along the baseline, 3.5 to the left and
            // 0.07 down.
            Assert.Equal(new[] { 25, -3.5, -0.07 }, left.CalculatedLinks.Single().CalculatedPoints[1].StationOffsetElevationToBaseline);
            Assert.True(File.Exists(File3D));

            // A station written to a container's stream reads back with its station and sections.
            ExportCorridorStation station = ((ExportCorridor)extracted[0]).Strips[0].Stations[1];
            MemoryStream stream = new MemoryStream();
            // Write puts the element's type name first, so the reader takes that string before
            // Read reads the station itself.
            station.Write(new BinaryWriter(stream));
            stream.Position = 0;
            BinaryReader reader = new BinaryReader(stream);
            Assert.Equal("CorridorStation", ExportElement.ReadBinString(reader));
            ExportCorridorStation read = new ExportCorridorStation();
            read.Read(reader);
            Assert.Equal(25, read.Station);
            Assert.NotEmpty(read.Sections);
            Assert.Equal(station.Sections.Select(s => s.SubAssemblyDbEntity.Name), read.Sections.Select(s => s.SubAssemblyDbEntity.Name));
            // The position equal to the length shows that Read consumed exactly what Write
            // produced.
            Assert.Equal(stream.Length, stream.Position);
        }
        finally
        {
            File.Delete(File3D);
            File.Delete(container);
        }
    }
}
