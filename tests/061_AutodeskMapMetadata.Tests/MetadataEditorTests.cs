/*
 * Drives the metadata editor and its dialogs on screen through the service started by
 * MetadataTestSupport, then checks what reached the document, the screen or the user
 * configuration. Each test sets the editor's Metadata, calls InitializeUI and shows it before
 * looking up controls, because the tab strip, the property tree and the buttons are found by
 * walking the live control tree. Edits go in through the tree (CommitValue, a node's Data) or by
 * key messages from DialogKeys. Modal dialogs are worked from inside their own message loop, via a
 * BeginInvoke queued from Shown.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using Autodesk.Map.Metadata;
using Autodesk.Map.Metadata.Common.UI;
using Xunit;

/// <summary>The metadata editor (Windows Forms, under Xvfb) on metadata of the current standard: an edit through its property tree is applied and saved.</summary>
public class MetadataEditorTests
{
    [Fact]
    public void EditInThePropertyTreeIsAppliedAndSaved()
    {
        // The Default profile, so the tab list and paths below are that handler's.
        MetadataService service = MetadataServiceTests.Start();
        Metadata metadata = service.CreateMetadata(new Dictionary<string, object> { { "AUTOSYNC_TITLE", "Parcels" } });
        using (MetadataEditor editor = service.CreateMetadataEditor())
        {
            // Set by EditCommitted when Apply is pressed; stays null if the editor never commits.
            Metadata applied = null;
            editor.EditCommitted += (s, e) => applied = e.Metadata;
            // Metadata must be in place before InitializeUI builds the tabs and the tree from it;
            // DoEvents lets the shown form finish its layout before controls are read.
            editor.Metadata = metadata;
            editor.InitializeUI();
            editor.Show();
            Application.DoEvents();

            // The identification tab holds the citation's title.
            MetadataTestSupport.All(editor).OfType<TabStrip>().Single().SelectedIndex = System.Array.IndexOf(service.Handler.GetMetadtaTabs(editor.RootNode), "idinfo");
            // The tree is looked up after the tab switch so that it holds the identification
            // section's nodes.
            MetadataPropertyTreeView view = MetadataTestSupport.All(editor).OfType<MetadataPropertyTreeView>().Single();
            PropertyTreeNode title = MetadataTestSupport.Find(view.RootNode, "title");
            Assert.NotNull(title);
            Assert.Equal("Parcels", title.Value);
            // CommitValue answers true when the tree takes the new value; the edit is what enables
            // Apply.
            Assert.True(view.CommitValue(title, "Parcels 2024"));
            Button apply = MetadataTestSupport.All(editor).OfType<Button>().Single(b => b.Name == "_btnApply");
            Assert.True(apply.Enabled);
            apply.PerformClick();

            // The editor edits and commits the very object it was given, not a copy, so the save
            // below reads the edit from the caller's instance.
            Assert.Same(metadata, applied);
            using (var stream = new MemoryStream())
            {
                // Round trip through the serializer, so the assertion checks the written XML and
                // not just the in-memory tree.
                service.SerializerMetadata(stream, applied);
                stream.Position = 0;
                Metadata saved = service.DeserializerMetadata(stream);
                Assert.Equal("Parcels 2024", saved.Content.SelectSingleNode("idinfo/citation/citeinfo/title").InnerText);
            }
        }
    }

    // The overview of the row the pointer rests on shows below the pointer (the tooltip's colour there), and goes when the
    // pointer leaves the tree and when the editor closes.
    [Fact]
    public void RowOverviewGoesWithThePointerAndTheEditor()
    {
        // The FGDC profile, whose tree has a citeinfo row.
        MetadataService service = MetadataTestSupport.Start("FGDC");
        using (MetadataEditor editor = service.CreateMetadataEditor())
        {
            editor.Metadata = service.CreateMetadata(new Dictionary<string, object> { { "AUTOSYNC_TITLE", "Parcels" } });
            editor.InitializeUI();
            editor.Show();
            Application.DoEvents();
            MetadataPropertyTreeView view = MetadataTestSupport.All(editor).OfType<MetadataPropertyTreeView>().Single();
            // Column 0 of the citeinfo row; the pointer goes 10 pixels into it at mid-height, in
            // screen coordinates, because Cursor.Position and CopyFromScreen both work on the
            // screen.
            Rectangle row = view.DataGridView.GetCellDisplayRectangle(0, MetadataTestSupport.Find(view.RootNode, "citeinfo").RowIndex, false);
            Point on = view.DataGridView.PointToScreen(new Point(row.X + 10, row.Y + row.Height / 2));
            // Pumps messages for the given milliseconds in 20 ms steps so hover timers can fire,
            // then grabs a 40×6 strip at (+8, +52) from the pointer and answers whether any pixel
            // of its middle row has the tooltip colour SystemColors.Info.
            Func<int, bool> shownAfter = ms =>
            {
                for (DateTime end = DateTime.Now.AddMilliseconds(ms); DateTime.Now < end; System.Threading.Thread.Sleep(20)) Application.DoEvents();
                using (var screen = new Bitmap(40, 6))
                {
                    using (Graphics g = Graphics.FromImage(screen)) g.CopyFromScreen(on.X + 8, on.Y + 52, 0, 0, screen.Size);
                    return Enumerable.Range(0, 40).Any(x => screen.GetPixel(x, 3).ToArgb() == SystemColors.Info.ToArgb());
                }
            };
            // The pointer is first put one pixel to the left so that arriving on the point is a
            // real move; the overview then has up to 1500 ms to show.
            Action hover = () => { Cursor.Position = new Point(on.X - 1, on.Y); Application.DoEvents(); Cursor.Position = on; Assert.True(shownAfter(1500), "no overview"); };
            hover();
            // 20 pixels past the editor's right edge, at the same height, is outside the tree.
            Cursor.Position = new Point(editor.Right + 20, on.Y);
            Assert.False(shownAfter(300), "overview after the pointer left");
            hover();
            // OK closes the editor; the overview must close with it.
            MetadataTestSupport.All(editor).OfType<Button>().Single(b => b.Name == "_btnOk").PerformClick();
            Assert.False(shownAfter(300), "overview after the editor closed");
        }
    }

    // A citation and a contact holding, in the standard's order, every element the FGDC dialogs write (edition, series,
    // publication, larger work; addresses, fax, hours, instructions) are right entries: saved into their rows, the rows
    // are not flagged.
    [Fact]
    public void CitationAndContactWithEveryElementTheDialogsWriteAreNotFlagged()
    {
        MetadataService service = MetadataTestSupport.Start("FGDC");
        var saved = new XmlDocument();
        // Two sections, citeinfo and cntinfo, each carrying every optional element in order,
        // including two cntaddr entries.
        saved.LoadXml("<saved><citeinfo><origin>County GIS</origin><pubdate>2024</pubdate><pubtime>1200</pubtime><title>Parcels</title>"
            + "<edition>2</edition><geoform>map</geoform><serinfo><sername>County maps</sername><issue>4</issue></serinfo>"
            + "<pubinfo><pubplace>Springfield</pubplace><publish>County</publish></pubinfo><othercit>Survey of 1990</othercit>"
            + "<onlink>http://example.org/parcels</onlink><lworkcit><citeinfo><title>County atlas</title></citeinfo></lworkcit></citeinfo>"
            + "<cntinfo><cntperp><cntper>Ann Smith</cntper></cntperp><cntpos>Clerk</cntpos>"
            + "<cntaddr><addrtype>mailing</addrtype><address>1 Main St</address><city>Springfield</city><state>IL</state><postal>62701</postal><country>USA</country></cntaddr>"
            + "<cntaddr><addrtype>physical</addrtype><city>Shelbyville</city><state>IL</state><postal>62565</postal></cntaddr>"
            + "<cntvoice>555-0100</cntvoice><cnttdd>555-0101</cnttdd><cntfax>555-0102</cntfax><cntemail>ann@example.org</cntemail>"
            + "<hours>9-5</hours><cntinst>Call first</cntinst></cntinfo></saved>");
        using (MetadataEditor editor = service.CreateMetadataEditor())
        {
            editor.Metadata = service.CreateMetadata(new Dictionary<string, object> { { "AUTOSYNC_TITLE", "Parcels" } });
            editor.InitializeUI();
            editor.Show();
            Application.DoEvents();
            MetadataPropertyTreeView view = MetadataTestSupport.All(editor).OfType<MetadataPropertyTreeView>().Single();
            // Each top-level element replaces the Data of the tree node of the same name; Valid
            // must hold, and a failure message names the element and the node's ErrorMessage.
            foreach (XmlElement value in saved.DocumentElement.ChildNodes)
            {
                var node = (MetadataPropertyTreeNode)MetadataTestSupport.Find(view.RootNode, value.Name);
                node.Data = value;
                Assert.True(node.Valid, value.Name + ": " + node.ErrorMessage);
            }
        }
    }

    /// <summary>The options dialog (as MAPMETADATAOPTIONS shows it) and the template import dialog, each driven by keys:
    /// Return in the open list takes the entry and keeps the dialog; Return in a box then presses OK, which takes it.</summary>
    [Fact]
    public void ReturnInAnOpenListTakesTheEntryAndReturnInABoxPressesOK()
    {
        // GetTempFileName creates the file, so the import dialog's path box holds an existing
        // path.
        MetadataService service = MetadataTestSupport.Start("FGDC");
        string template = Path.GetTempFileName();
        var chosen = new List<string>();
        // Queued from Shown with BeginInvoke so the key presses run inside the dialog's modal loop
        // once it is up. Choose moves the single list one entry down and presses Return, recording
        // what it answers; Return in the box must then press OK. If the dialog is still open, that
        // is recorded and the dialog is closed, so ShowDialog answers Cancel and the assertion
        // fails.
        Func<Form, Control, DialogResult> keys = (form, box) =>
        {
            form.Shown += (s, e) => form.BeginInvoke((MethodInvoker)(() =>
            {
                chosen.Add(DialogKeys.Choose(form, MetadataTestSupport.All(form).OfType<ComboBox>().Single()));
                box.Focus();
                DialogKeys.Press(box, Keys.Return);
                if (form.DialogResult == DialogResult.None) { chosen.Add("Return in the box kept the dialog"); form.Close(); }
            }));
            return form.ShowDialog();
        };
        // The options dialog is driven with its first check box as the box that receives Return.
        using (Form options = service.CreateMetadataOptionsEditor())
            Assert.Equal(DialogResult.OK, keys(options, MetadataTestSupport.All(options).OfType<CheckBox>().First()));
        // Two templates, so one step down the list picks the second, Parcels.
        var import = new Autodesk.Map.Metadata.Dialog.MetadataTemplateImportDialog(new[] { new MetadataTemplate { Name = "Parcels" }, new MetadataTemplate { Name = "Roads" } });
        MetadataTestSupport.All(import).Single(c => c.Name == "_txtPath").Text = template;
        Assert.Equal(DialogResult.OK, keys(import, MetadataTestSupport.All(import).Single(c => c.Name == "_txtPath")));
        // One entry per dialog: the options list then the import list; any extra entry would be a
        // failure recorded by keys.
        Assert.Equal(new[] { "Default", "Parcels" }, chosen);
        // OK in the options dialog applied the chosen standard and wrote it to the user
        // configuration file.
        Assert.Equal("Default", service.Standard);
        Assert.Contains("CurrentStandard=\"Default\"", File.ReadAllText(MetadataConstants.METADATA_CONFIGURATION_FILE_NEW));
        Assert.Equal("Parcels", import.TemplateName);
    }
}
