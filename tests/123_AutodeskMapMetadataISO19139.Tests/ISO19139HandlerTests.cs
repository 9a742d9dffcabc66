/*
 * Drives the ISO 19139 metadata handler through the MetadataService that MetadataTestSupport.Start
 * loads for the ISO19139 profile. The first test follows one document through its whole path. It
 * is read from the sample into a compact form, filled from autosync variables, saved with its
 * class and value wrappers restored, read again, and shown in the editor's tree. The second test
 * opens the attribute editor and a complex value's editor as a user would. For each, WhenShown's
 * timer waits for the modal window, asks MetadataTestSupport what is misplaced in it and cancels
 * it.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;
using Autodesk.Map.Metadata;
using Autodesk.Map.Metadata.Common.UI;
using Autodesk.Map.Metadata.ISO19139.Custom.Dialog;
using Xunit;

/// <summary>The ISO 19139 handler (123) as the metadata service loads it from the configuration's ISO19139 profile.</summary>
public class ISO19139HandlerTests
{
    /// <summary>
    /// The saved document uses this namespace, so queries on it need the gmd prefix, while the
    /// compact content is queried by local name or plain path.
    /// </summary>
    const string Gmd = "http://www.isotc211.org/2005/gmd";

    /// <summary>
    /// Returns null when FindXmlElement finds nothing, which lets a test assert that an element was
    /// removed.
    /// </summary>
    static string Text(XmlElement root, string path)
    {
        XmlElement e = Autodesk.Map.Metadata.Common.Xml.XmlService.FindXmlElement(path, root);
        return e == null ? null : e.InnerText;
    }

    [Fact]
    public void DocumentIsReadCompactUpdatedFromVariablesAndSavedWithItsWrappers()
    {
        MetadataService service = MetadataTestSupport.Start("ISO19139");
        Assert.Equal("Autodesk.Map.Metadata.ISO19139.ISO19139SpecializationHandler", service.Handler.GetType().FullName);
        // The tab order matters: the editor's tab index 1 further down selects identificationInfo.
        Assert.Equal(new[] { "general", "identificationInfo", "dataQualityInfo", "referenceSystemInfo", "distributionInfo" }, service.Handler.GetMetadtaTabs(null));

        Metadata metadata;
        using (Stream file = File.OpenRead(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "samples", "parcels.xml")))
            metadata = service.DeserializerMetadata(file);
        // Read: the class and value wrappers are gone, a code list's value moves onto its property.
        Assert.Equal("Parcels", metadata.Content.SelectSingleNode("*[local-name()='identificationInfo']/*[local-name()='citation']/*/*[local-name()='title']").InnerXml);
        // Once read, the code list's value sits as a codeListValue attribute on role itself.
        Assert.Equal("pointOfContact", ((XmlElement)metadata.Content.SelectSingleNode("//*[local-name()='role']")).GetAttribute("codeListValue"));
        Assert.True(service.ValidateMetadata(metadata));

        // The west longitude comes back as -71.250000, written with six decimals.
        service.ApplyMetadataVariables(metadata, new Dictionary<string, object> { { "AUTOSYNC_TITLE", "Parcels 2024" }, { "AUTOSYNC_WEST_BOUNDING_COORDINATE", "-71.25" }, { "AUTOSYNC_FORMAT_NAME", "SDF" } }, true);
        Assert.Equal("Parcels 2024", Text(metadata.Content, "MD_Metadata/identificationInfo/citation/CI_Citation/title"));
        Assert.Equal("-71.250000", Text(metadata.Content, "MD_Metadata/identificationInfo/extent/geographicElement/EX_GeographicBoundingBox/westBoundLongitude"));
        Assert.Equal("ISO 19139", Text(metadata.Content, "MD_Metadata/metadataStandardName"));
        // Variables the resource does not give remove their elements (the abstract).
        Assert.Null(Text(metadata.Content, "MD_Metadata/identificationInfo/abstract"));

        using (var stream = new MemoryStream())
        {
            service.SerializerMetadata(stream, metadata);
            stream.Position = 0;
            XmlDocument saved = new XmlDocument();
            saved.Load(stream);
            var ns = new XmlNamespaceManager(saved.NameTable);
            ns.AddNamespace("gmd", Gmd);
            // Saving puts MD_DataIdentification and CharacterString back around the compact title.
            Assert.Equal("Parcels 2024", saved.SelectSingleNode("/gmd:MD_Metadata/gmd:identificationInfo/gmd:MD_DataIdentification/gmd:citation/gmd:CI_Citation/gmd:title/gmd:CharacterString", ns).InnerText);
            Assert.Equal("SDF", saved.SelectSingleNode("//gmd:distributionInfo/gmd:MD_Distribution/gmd:distributionFormat/gmd:MD_Format/gmd:name/gmd:CharacterString", ns).InnerText);
            // The code list value goes back onto a CI_RoleCode child of role.
            Assert.Equal("pointOfContact", ((XmlElement)saved.SelectSingleNode("//gmd:role/gmd:CI_RoleCode", ns)).GetAttribute("codeListValue"));
            stream.Position = 0;
            // Reading the saved stream again gives the same compact content, so save and read undo
            // each other for this document.
            Assert.Equal(metadata.Content.OuterXml, service.DeserializerMetadata(stream).Content.OuterXml);
        }

        // The editor's identification tab shows the compact elements as rows.
        using (MetadataEditor editor = service.CreateMetadataEditor())
        {
            editor.Metadata = metadata;
            editor.InitializeUI();
            editor.Show();
            // Lets the shown form create and lay out its controls before they are searched.
            Application.DoEvents();
            MetadataTestSupport.All(editor).OfType<TabStrip>().Single().SelectedIndex = 1;
            MetadataPropertyTreeView view = MetadataTestSupport.All(editor).OfType<MetadataPropertyTreeView>().Single();
            Assert.Equal("Parcels 2024", MetadataTestSupport.Find(view.RootNode, "title").Value);
        }

        // Another standard's document is refused.
        Metadata fgdc = service.GetHandler("FGDC").CreateEmptyMetadata();
        Assert.False(service.ValidateMetadata(fgdc));
    }

    /// <summary>Answers the modal window of the type once it shows (what is misplaced in it), closing it with Cancel.</summary>
    static Func<string> WhenShown(string type)
    {
        // Stays null until a matching window shows; after that it holds what MetadataTestSupport
        // reports as misplaced, where an empty string means nothing.
        string misplaced = null;
        // A Windows Forms timer ticks on the UI thread, so it keeps running inside the modal
        // dialog's message loop and can reach the dialog.
        var timer = new Timer { Interval = 200 };
        timer.Tick += (s, e) =>
        {
            // ToList copies the open forms first, because clicking Cancel closes the form and
            // changes Application.OpenForms.
            foreach (Form form in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == type && f.Visible).ToList())
            {
                // Stopping on the first match means the window is answered only once.
                timer.Stop();
                misplaced = MetadataTestSupport.Misplaced(form);
                MetadataTestSupport.All(form).OfType<Button>().Single(b => b.Name == "_btnCancel").PerformClick();
            }
        };
        timer.Start();
        return () => misplaced;
    }

    // The tree's Edit attribute on a code list row and a complex value's editor show every control placed, readable
    // and reachable.
    [Fact]
    public void AttributeEditorAndComplexValueEditorAreLaidOut()
    {
        MetadataService service = MetadataTestSupport.Start("ISO19139");
        using (Stream file = File.OpenRead(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "samples", "parcels.xml")))
        using (MetadataEditor editor = service.CreateMetadataEditor())
        {
            editor.Metadata = service.DeserializerMetadata(file);
            editor.InitializeUI();
            editor.Show();
            Application.DoEvents();
            MetadataPropertyTreeView view = MetadataTestSupport.All(editor).OfType<MetadataPropertyTreeView>().Single();

            Func<string> attributes = WhenShown("MetadataAttributeEditor");
            // The tree's menu opened by a right click on the code list's row, its Edit attribute clicked: the menu goes.
            Action<Control, Point, int> click = (control, at, button) => // the pointer's move there, a button's down and up
            {
                // The real cursor is moved to the target as well, for code that reads the pointer
                // instead of the message.
                Cursor.Position = control.PointToScreen(at);
                // WndProc is protected and is called by reflection, so each message is handled at
                // once instead of being queued. wParam is 2 for button 0x204, 1 for any other down
                // message and 0 otherwise. lParam packs y into its high 16 bits and x into its low
                // bits, both relative to the control.
                foreach (int message in new[] { 0x200, button, button + 1 })
                    typeof(Control).GetMethod("WndProc", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(control,
                        new object[] { Message.Create(control.Handle, message, (IntPtr)(message == button ? (button == 0x204 ? 2 : 1) : 0), (IntPtr)((at.Y << 16) | at.X)) });
            };
            PropertyTreeNode role = MetadataTestSupport.Find(view.RootNode, "role");
            // Makes role's row current first, so the menu acts on that row.
            view.DataGridView.CurrentCell = view.DataGridView[0, role.RowIndex];
            Rectangle cell = view.DataGridView.GetCellDisplayRectangle(0, role.RowIndex, false);
            // Clicks 5 pixels inside the cell's left edge at mid height, with 0x204 for the right
            // click that opens the menu.
            click(view.DataGridView, new Point(cell.X + 5, cell.Y + cell.Height / 2), 0x204);
            ToolStripItem edit = view.ContextMenu.Items["EditAttribute"];
            Assert.True(view.ContextMenu.Visible && edit.Visible, "no menu with Edit attribute");
            // Clicks the menu item at its centre with 0x201, whose down message carries a wParam
            // of 1.
            click(view.ContextMenu, new Point(edit.Bounds.X + edit.Bounds.Width / 2, edit.Bounds.Y + edit.Bounds.Height / 2), 0x201);
            Assert.False(view.ContextMenu.Visible, "the menu stayed after its item was clicked");
            // Passes only if the window showed with nothing misplaced; otherwise the failure
            // message is the report, or no attribute editor when it never showed.
            Assert.True(attributes() == "", attributes() ?? "no attribute editor");

            // A citation's editor as its complex-value popup opens it (its second button: the editor itself).
            Func<string> values = WhenShown("BaseEditor");
            XmlElement citation = (XmlElement)editor.Metadata.Content.SelectSingleNode("//*[local-name()='CI_Citation']");
            // The last argument, 1, picks the popup's second button, the one that opens the editor
            // itself.
            new ComplexListLabelEditor(service.XmlService.FindSchemaElement(citation)).StartEdit(null, new DataGridViewCustomEditingValue("Parcels", citation), 1);
            Assert.True(values() == "", values() ?? "no value editor");
        }
    }
}
