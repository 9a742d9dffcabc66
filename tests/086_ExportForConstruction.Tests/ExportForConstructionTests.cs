/*
 * Drives the Export For Construction panel inside CadHost and checks the 3D polylines it writes.
 * Export runs the PALETTE sample with an Application.Idle handler, which closes and counts message
 * boxes, finds the visible form hosting the panel, and lets the test set controls once. The
 * handler then clicks Button1 and closes the palette. The tests read model space of the active
 * document's database, or of one a test captured before a new drawing opened.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Autodesk.AutoCAD.DatabaseServices;
using CadHost;
using ExportForConstruction;
using Xunit;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;

// The sample script makes corridor Road (CL; EOP left and right in style Edge, plan layer C-EDGE)
// and Road2 (CL, SHOULDER), which starts where Road ends, then shows the panel with PALETTE, as the
// program's palette set would. Each test drives the panel as a user would, then closes it.
public class ExportForConstructionTests
{
    static readonly string Plugin = typeof(UC_ExportForConstruction).Assembly.Location;
    static readonly string Sample = File.ReadAllText(Path.Combine(Path.GetDirectoryName(Plugin), "samples", "PALETTE.txt"));

    static T Find<T>(Control panel, string name) where T : Control { return (T)panel.Controls.Find(name, true).Single(); }

    /// <summary>
    /// Checks exactly the listed codes and unchecks all others, so the result does not depend on
    /// what the panel checked by default.
    /// </summary>
    static void Check(Control panel, params string[] codes)
    {
        foreach (ListViewItem item in Find<ListView>(panel, "LST_Codes").Items)
            item.Checked = codes.Contains(item.Text);
    }

    /// <summary>Runs the script; when the panel shows, drive sets it up, Button1 exports and the
    /// palette is closed. Message boxes are answered as they show; the count is returned.</summary>
    static int Export(Action<Control> drive)
    {
        // driven limits the setup and export to one pass, although the handler runs on every idle
        // pass.
        bool driven = false;
        int messageBoxes = 0;
        EventHandler user = (s, e) =>
        {
            // Boxes are closed on whichever idle pass finds them visible, including ones shown
            // while Button1's export is running.
            foreach (Form box in System.Windows.Forms.Application.OpenForms.Cast<Form>().Where(f => f.Visible && f.GetType().Name == "MessageBoxForm").ToList())
            {
                messageBoxes++;
                box.Close();
            }
            // The palette is found by a direct child named UC_ExportForConstruction, because the
            // search does not recurse.
            Form palette = System.Windows.Forms.Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f.Controls.Find("UC_ExportForConstruction", false).Length == 1);
            if (palette == null || driven)
                return;
            driven = true;
            drive(palette);
            Find<Button>(palette, "Button1").PerformClick();
            // Closing the palette ends the sample script, which lets Host.Run return.
            palette.Close();
        };
        System.Windows.Forms.Application.Idle += user;
        try { Host.Run(new[] { Plugin }, new StringReader(Sample), new StringWriter()); }
        finally { System.Windows.Forms.Application.Idle -= user; }
        // Fails when the panel never showed, since the tests would otherwise check an export that
        // never happened.
        Assert.True(driven);
        return messageBoxes;
    }

    static List<Polyline3d> Polylines(Database db)
    {
        using (Transaction tr = db.TransactionManager.StartTransaction())
        {
            var modelSpace = (BlockTableRecord)tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(db), OpenMode.ForRead);
            // ToList runs the query while the transaction is still open.
            return modelSpace.Cast<ObjectId>().Select(id => tr.GetObject(id, OpenMode.ForRead)).OfType<Polyline3d>().ToList();
        }
    }

    /// <summary>
    /// This follows the active document, so once a new drawing opens it gives that drawing's
    /// database.
    /// </summary>
    static Database Current { get { return Application.DocumentManager.MdiActiveDocument.Database; } }

    [Fact]
    public void CheckedCodesOfTheChosenCorridorBecome3DPolylinesOnTheirStylesPlanLayer()
    {
        string[] codes = null;
        Export(panel =>
        {
            // The list starts with the placeholder and All Corridors, then the corridors by name.
            Assert.Equal(new[] { "---", "All Corridors", "Road", "Road2" }, Find<ComboBox>(panel, "CBO_Corridors").Items.Cast<string>());
            Find<ComboBox>(panel, "CBO_Corridors").SelectedItem = "Road";
            codes = Find<ListView>(panel, "LST_Codes").Items.Cast<ListViewItem>().Select(i => i.Text).ToArray();
            Check(panel, "EOP");
        });
        // Road has CL and EOP. With only EOP checked, the export gives one polyline for each side,
        // both on the Edge style's plan layer C-EDGE.
        Assert.Equal(new[] { "CL", "EOP" }, codes);
        Assert.Equal(new[] { "C-EDGE", "C-EDGE" }, Polylines(Current).Select(p => p.Layer));
    }

    [Fact]
    public void AnExistingLayerChosenInThePanelTakesThePlaceOfTheStyleLayer()
    {
        Export(panel =>
        {
            Find<ComboBox>(panel, "CBO_Corridors").SelectedItem = "Road";
            Check(panel, "EOP");
            Find<CheckBox>(panel, "CHK_ExistingLayer").Checked = true;
            // Layer 0 exists in every drawing, so it is always available as the existing layer.
            Find<ComboBox>(panel, "CBO_QUADATORLayer").SelectedItem = "0";
        });
        Assert.Equal(new[] { "0", "0" }, Polylines(Current).Select(p => p.Layer));
    }

    [Fact]
    public void AllCorridorsListsEachCodeOnceAndJoinMergesLinesThatMeet()
    {
        string[] codes = null;
        int messageBoxes = Export(panel =>
        {
            Find<ComboBox>(panel, "CBO_Corridors").SelectedItem = "All Corridors";
            codes = Find<ListView>(panel, "LST_Codes").Items.Cast<ListViewItem>().Select(i => i.Text).ToArray();
            Check(panel, "CL");
            Find<CheckBox>(panel, "CHK_Join").Checked = true;
        });
        // All Corridors combines Road's CL and EOP with Road2's CL and SHOULDER, and lists the
        // shared CL once.
        Assert.Equal(new[] { "CL", "EOP", "SHOULDER" }, codes);
        Assert.Equal(1, messageBoxes);
        Polyline3d joined = Polylines(Current).Single();
        Assert.Equal("(0,0,100)", joined.StartPoint.ToString());
        // Road2 starts where Road ends, so the two CL lines join into one from Road's start to
        // Road2's end.
        Assert.Equal("(200,50,108)", joined.EndPoint.ToString());
    }

    [Fact]
    public void NewDrawingTakesThePolylinesOutOfTheCurrentOneAndOpensIt()
    {
        string file = Path.Combine(Path.GetTempPath(), "export-for-construction.dwg");
        File.Delete(file);
        try
        {
            Database original = null;
            Export(panel =>
            {
                original = Current;
                Find<ComboBox>(panel, "CBO_Corridors").SelectedItem = "Road";
                Check(panel, "EOP");
                Find<CheckBox>(panel, "CHK_NewDrawing").Checked = true;
                Find<TextBox>(panel, "TXT_NewDWG").Text = file;
                Find<CheckBox>(panel, "CHK_openDWG").Checked = true;
            });
            // The original drawing no longer has the polylines, which shows they were moved rather
            // than copied.
            Assert.Empty(Polylines(original));
            // With CHK_openDWG set, the new drawing becomes the active document.
            Assert.NotSame(original, Current);
            Assert.Equal(new[] { "C-EDGE", "C-EDGE" }, Polylines(Current).Select(p => p.Layer));
        }
        finally { File.Delete(file); }
    }
}
