/*
 * Runs the FGDC profile's handler through the metadata service and editor: documents are created
 * from variables, validated and round-tripped, and custom rows of the property tree open their
 * modal dialogs. EditInDialog is the shared path: it selects a row's custom cell, starts editing,
 * and a timer whose Tick runs inside the dialog's modal loop finds the dialog, fills it and clicks
 * a button; the test then reads the document the editor was given. Show lays the editor out once
 * and Tab switches the tree to a section by index in the handler's tab order, e.g. 0 idinfo, 2
 * spdoinfo, 3 spref, 5 distinfo.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;
using Autodesk.Map.Metadata;
using Autodesk.Map.Metadata.Common.UI;
using Xunit;

/// <summary>The FGDC handler (063) as the metadata service loads it from the configuration's FGDC profile (the current one as shipped).</summary>
public class FGDCHandlerTests
{
    /// <summary>
    /// Each start makes a new user folder and selects the FGDC profile.
    /// </summary>
    static MetadataService Start() { return MetadataTestSupport.Start("FGDC"); }

    /// <summary>
    /// Paths here are relative to Content, without a leading metadata step; null when nothing
    /// matches.
    /// </summary>
    static string Text(Metadata metadata, string path)
    {
        XmlNode node = metadata.Content.SelectSingleNode(path);
        return node == null ? null : node.InnerText;
    }

    [Fact]
    public void FgdcProfileCreatesValidatesAndLoadsItsDocuments()
    {
        MetadataService service = Start();
        Assert.Equal("Autodesk.Map.Metadata.FGDC.FGDCSpecializationHandler", service.Handler.GetType().FullName);

        // The coordinate comes in as a string and is written with six decimals: "-71.5" becomes
        // "-71.500000".
        Metadata metadata = service.CreateMetadata(new Dictionary<string, object> { { "AUTOSYNC_TITLE", "Parcels" }, { "AUTOSYNC_WEST_BOUNDING_COORDINATE", "-71.5" } });
        Assert.True(service.ValidateMetadata(metadata));
        Assert.Equal("Parcels", Text(metadata, "idinfo/citation/citeinfo/title"));
        Assert.Equal("-71.500000", Text(metadata, "idinfo/spdom/bounding/westbc"));
        // Also where the user's locale writes a comma, as other readers of the standard take it.
        System.Globalization.CultureInfo culture = System.Threading.Thread.CurrentThread.CurrentCulture;
        try
        {
            // Under de-DE a decimal -71.5m would format as "-71,5"; the handler must still write
            // "-71.500000" with a point.
            System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("de-DE");
            Metadata comma = service.CreateMetadata(new Dictionary<string, object> { { "AUTOSYNC_WEST_BOUNDING_COORDINATE", -71.5m } });
            Assert.Equal("-71.500000", Text(comma, "idinfo/spdom/bounding/westbc"));
        }
        finally
        {
            // Restores the thread's culture even when an assertion fails, so later tests run under
            // the original one.
            System.Threading.Thread.CurrentThread.CurrentCulture = culture;
        }
        Assert.Equal("FGDC-STD-001-1998", Text(metadata, "metainfo/metstdv"));
        // The tab order that Show and Tab indices rely on.
        Assert.Equal(new[] { "idinfo", "dataqual", "spdoinfo", "spref", "eainfo", "distinfo", "metainfo" }, service.Handler.GetMetadtaTabs(null));

        // A section the standard does not have makes the document invalid.
        Metadata other = service.CreateMetadata(null);
        other.Content.AppendChild(other.Content.OwnerDocument.CreateElement("MD_DataIdentification"));
        Assert.False(service.ValidateMetadata(other));

        // The serialize and load round trip must reproduce the XML exactly.
        using (var stream = new MemoryStream())
        {
            service.SerializerMetadata(stream, metadata);
            stream.Position = 0;
            Assert.Equal(metadata.Content.OuterXml, service.DeserializerMetadata(stream).Content.OuterXml);
        }
    }

    // Shows the editor on the tab; answers its property tree.
    static MetadataPropertyTreeView Show(MetadataEditor editor, int tab)
    {
        // A fixed 600×500 size gives every test the same layout before the tab is chosen.
        editor.InitializeUI();
        editor.Size = new System.Drawing.Size(600, 500);
        editor.Show();
        Application.DoEvents();
        return Tab(editor, tab);
    }

    static MetadataPropertyTreeView Tab(MetadataEditor editor, int tab)
    {
        // Setting the strip's index replaces the tree's content; the tree is looked up afterwards.
        MetadataTestSupport.All(editor).OfType<TabStrip>().Single().SelectedIndex = tab;
        return MetadataTestSupport.All(editor).OfType<MetadataPropertyTreeView>().Single();
    }

    // Starts editing the element's custom cell in the property tree and answers the modal dialog of the given
    // type as a user would (a timer fills it and clicks the button, if the dialog is still up); answers the dialog's type name.
    static string EditInDialog(MetadataPropertyTreeView view, string element, string dialogType, Action<Form> fill, string button = "_btnSave")
    {
        // Find answers the first node with that name in depth-first order.
        PropertyTreeNode node = MetadataTestSupport.Find(view.RootNode, element);
        if (node.NodeType == PropertyTreeNodeType.Collection) node = (PropertyTreeNode)node.Nodes[0]; // its first entry
        Assert.Equal(PropertyTreeNodeDataType.Customized, node.DataType);

        // Column 1 holds the value cell whose editing control opens the dialog.
        view.DataGridView.CurrentCell = view.DataGridView[1, node.RowIndex];
        Assert.True(view.DataGridView.BeginEdit(true));
        var cell = Assert.IsType<DataGridViewCustomEditingControl>(view.DataGridView.EditingControl);

        // Stays null if the dialog never appears, which callers see as a mismatch with the
        // expected type name.
        string dialog = null;
        // The timer is needed because PerformEdit(-1) blocks in the modal dialog; its Tick still
        // runs inside that loop every 200 ms until the dialog shows, then stops so the dialog is
        // handled once.
        var timer = new Timer { Interval = 200 };
        timer.Tick += (s, e) =>
        {
            Form form = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == dialogType && f.Visible);
            if (form == null) return;
            timer.Stop();
            dialog = form.GetType().Name;
            // fill may close the dialog itself (Return pressing Save), so the button is clicked
            // only while it is still visible.
            fill(form);
            if (form.Visible) MetadataTestSupport.All(form).OfType<Button>().Single(b => b.Name == button).PerformClick();
        };
        timer.Start();
        cell.PerformEdit(-1);
        // EndEdit after the dialog has closed commits the cell; it must succeed for the edit to
        // reach the document.
        Assert.True(view.DataGridView.EndEdit());
        return dialog;
    }

    [Fact]
    public void SpatialDataOrganizationEditorOpensFromThePropertyTreeAndItsSaveReachesTheDocument()
    {
        MetadataService service = Start();
        Metadata metadata = service.CreateMetadata(new Dictionary<string, object> { { "AUTOSYNC_TITLE", "Parcels" } });
        using (MetadataEditor editor = service.CreateMetadataEditor())
        {
            editor.Metadata = metadata;
            // Tab 2 is spdoinfo; the text typed in the dialog must appear as indspref after Save.
            Assert.Equal("FGDCSpatialDataOrganizationInfoEditor", EditInDialog(Show(editor, 2), "spdoinfo", "FGDCSpatialDataOrganizationInfoEditor",
                form => MetadataTestSupport.All(form).OfType<TextBox>().Single(t => t.Name == "textBoxIndirectSpatialReference").Text = "County parcel index"));
            Assert.Equal("County parcel index", Text(metadata, "spdoinfo/indspref"));
        }
    }

    /// <summary>The contact row's text opens the contact editor (a citation row's the same way); the address page's
    /// arrow, as the mouse moves over it, shows the address navigator, whose Add new makes the new address the current
    /// one; the saved contact, both addresses kept, reaches the document and its row is not flagged; the navigators
    /// (the addresses', a telephone's) close with the editor.</summary>
    [Fact]
    public void ContactEditorOpensFromItsRowsTextAndItsAddressArrowShowsTheAddresses()
    {
        // The navigators are captured inside the dialog callback and checked after it closes.
        MetadataService service = Start();
        Metadata metadata = service.CreateMetadata(new Dictionary<string, object> { { "AUTOSYNC_TITLE", "Parcels" } });
        using (MetadataEditor editor = service.CreateMetadataEditor())
        {
            editor.Metadata = metadata;
            SimplePopupWindow navigator = null;
            Form phones = null;
            MetadataPropertyTreeView view = Show(editor, 0);
            Assert.Equal("FGDCContactinfoEditor", EditInDialog(view, "cntinfo", "FGDCContactinfoEditor", form =>
            {
                // The address page's header button is found by its resource caption.
                Button header = MetadataTestSupport.All(form).OfType<ExpandablePage>().Select(p => p.Controls.OfType<Button>().Single())
                    .Single(b => b.Text == Autodesk.Map.Metadata.FGDC.ResourceMgr.Instance.GetString("ContactInfo_Title_ContactAddress"));
                // The arrow is the header's only sign of the navigator: it shows at the header's right end.
                using (var face = new System.Drawing.Bitmap(header.Width, header.Height))
                {
                    // Some pixel in a 16×16 area ending 4 pixels from the header's right edge must
                    // differ from the back colour, which shows the arrow is drawn.
                    header.DrawToBitmap(face, new System.Drawing.Rectangle(0, 0, header.Width, header.Height));
                    Assert.True(Enumerable.Range(header.Width - 20, 16).Any(x => Enumerable.Range(3, 16).Any(y => face.GetPixel(x, y).ToArgb() != header.BackColor.ToArgb())), "no navigator arrow");
                }
                // OnMouseMove is called directly, 12 pixels from the right end, inside the area
                // checked for the arrow, which brings up the address navigator popup.
                typeof(Control).GetMethod("OnMouseMove", BindingFlags.NonPublic | BindingFlags.Instance)
                    .Invoke(header, new object[] { new MouseEventArgs(MouseButtons.None, 0, header.Width - 12, header.Height / 2, 0) });
                navigator = Application.OpenForms.OfType<SimplePopupWindow>().FirstOrDefault(f => f.Visible);
                PopupNavigator voice = MetadataTestSupport.All(form).OfType<PopupNavigator>().Single(n => n.Name == "navigatorVoiceTele");
                // OnClick on the voice telephone navigator opens its own popup, which must also
                // close with the editor.
                typeof(Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(voice, new object[] { EventArgs.Empty });
                phones = voice.PopupForm;
                Assert.True(phones.Visible);
                Action<string, string> type = (name, text) => MetadataTestSupport.All(form).Single(t => t.Name == name).Text = text;
                type("textBoxPerson", "Ann Smith");
                // The first city fills the existing address; the second first presses Add new, so
                // two addresses are written.
                foreach (string city in new[] { "Springfield", "Shelbyville" })
                {
                    if (city != "Springfield") navigator.Navigator.AddNewItem.PerformClick();
                    type("comboBoxAddressType", "mailing");
                    type("textBoxCity", city);
                    type("textBoxStateProvince", "IL");
                    type("textBoxPostal", "62701");
                }
            }));
            Assert.NotNull(navigator);
            // Braces are stripped from the count text before comparing; "2 of 2" means the added
            // address is current and both were kept.
            Assert.Equal("2 of 2", navigator.Navigator.PositionItem.Text + " " + navigator.Navigator.CountItem.Text.Replace("{", "").Replace("}", ""));
            // The navigators went with the contact editor.
            Assert.False(navigator.Visible || phones.Visible, "a navigator stayed after its editor closed");
            // The popup is disposed by hand after the test reads it.
            navigator.Dispose();
            Assert.Equal("Ann Smith", Text(metadata, "idinfo/ptcontac/cntinfo/cntperp/cntper"));
            // Both addresses reach the document in the order entered.
            Assert.Equal(new[] { "Springfield", "Shelbyville" }, metadata.Content.SelectNodes("idinfo/ptcontac/cntinfo/cntaddr/city").Cast<XmlNode>().Select(n => n.InnerText));
            var row = (MetadataPropertyTreeNode)MetadataTestSupport.Find(view.RootNode, "cntinfo");
            // The row is checked after the save, so Valid reflects the contact written by the
            // dialog.
            Assert.True(row.Valid, row.ErrorMessage);
        }
    }

    /// <summary>A person's name typed in the contact editor stays with the person while the user looks at the
    /// organization choice and back, and is saved.</summary>
    [Fact]
    public void ContactNameTypedStaysWhenThePrimaryChoiceIsSwitchedAndBack()
    {
        MetadataService service = Start();
        Metadata metadata = service.CreateMetadata(new Dictionary<string, object> { { "AUTOSYNC_TITLE", "Parcels" } });
        string shown = null;
        using (MetadataEditor editor = service.CreateMetadataEditor())
        {
            editor.Metadata = metadata;
            EditInDialog(Show(editor, 0), "cntinfo", "FGDCContactinfoEditor", form =>
            {
                // The organization choice is checked and then the person choice again before the
                // box is read back.
                Func<string, Control> named = name => MetadataTestSupport.All(form).Single(c => c.Name == name);
                named("textBoxPerson").Text = "Ann Smith";
                ((RadioButton)named("radioOrganizationPrimary")).Checked = true;
                ((RadioButton)named("radioPersonPrimary")).Checked = true;
                shown = named("textBoxPerson").Text;
            });
        }
        // Checked both from the box read in the dialog and from the saved document.
        Assert.Equal("Ann Smith", shown);
        Assert.Equal("Ann Smith", Text(metadata, "idinfo/ptcontac/cntinfo/cntperp/cntper"));
    }

    [Fact]
    public void HorizontalSystemEditorOpensFromTheSpatialReferenceTabAndTheDocumentSavedShowsItAgain()
    {
        MetadataService service = Start();
        Metadata metadata = service.CreateMetadata(new Dictionary<string, object> { { "AUTOSYNC_TITLE", "Parcels" } });
        using (MetadataEditor editor = service.CreateMetadataEditor())
        {
            editor.Metadata = metadata;
            // Tab 3 is spref.
            MetadataPropertyTreeView view = Show(editor, 3);
            Assert.Equal("FGDCHorizontalEditor", EditInDialog(view, "horizsys", "FGDCHorizontalEditor",
                form =>
                {
                    // The geographic choice comes before the semi-axis box is filled.
                    MetadataTestSupport.All(form).OfType<RadioButton>().Single(r => r.Name == "radioButtonGeographic").Checked = true;
                    MetadataTestSupport.All(form).OfType<TextBox>().Single(t => t.Name == "textBoxsemiaxis").Text = "6378137";
                }));
            Assert.Equal("6378137", Text(metadata, "spref/horizsys/geodetic/semiaxis"));
            // After Save the tree still shows the vertical section next to horizsys.
            Assert.NotNull(MetadataTestSupport.Find(view.RootNode, "vertdef"));
            // Cancelled, the dialog leaves the system as it was.
            EditInDialog(view, "horizsys", "FGDCHorizontalEditor", form => { }, "_btnCancel");
            Assert.Equal("6378137", Text(metadata, "spref/horizsys/geodetic/semiaxis"));
        }

        // The document saved and opened again shows its values in the editor.
        using (var stream = new MemoryStream())
        {
            service.SerializerMetadata(stream, metadata);
            stream.Position = 0;
            using (MetadataEditor editor = service.CreateMetadataEditor())
            {
                // A new editor on the reloaded document must show the citation's title and the
                // horizontal system's value in their rows.
                editor.Metadata = service.DeserializerMetadata(stream);
                MetadataPropertyTreeView view = Show(editor, 0);
                Assert.Equal("Parcels", MetadataTestSupport.Find(view.RootNode, "citeinfo").Value);
                Assert.Equal("6378137", MetadataTestSupport.Find(Tab(editor, 3).RootNode, "horizsys").Value);
            }
        }
    }
    /// <summary>A Lambert Conformal Conic system (with its ellipsoid) made by keys in the horizontal editor: Return in the
    /// open Encoding type and Planar distance units lists takes the entry and keeps the dialog, the two parallels' boxes read as the first and the
    /// second, and the saved record passes the editor's Audit.</summary>
    [Fact]
    public void LambertConformalConicChosenByKeysIsSavedAndPassesAudit()
    {
        MetadataService service = Start();
        Metadata metadata = service.CreateMetadata(new Dictionary<string, object> { { "AUTOSYNC_TITLE", "Parcels" } });
        using (MetadataEditor editor = service.CreateMetadataEditor())
        {
            editor.Metadata = metadata;
            MetadataPropertyTreeView view = Show(editor, 3);
            string chosen = null, units = null, labels = null;
            EditInDialog(view, "horizsys", "FGDCHorizontalEditor", form =>
            {
                // Planar, then Map projection, brings up the encoding list.
                Func<string, Control> named = name => MetadataTestSupport.All(form).Single(c => c.Name == name);
                ((RadioButton)named("radioButtonPlanar")).Checked = true;
                ((RadioButton)named("radioButtonMapProjection")).Checked = true;
                // Eight entries down is the one expected to read Lambert Conformal Conic.
                chosen = DialogKeys.Choose(form, (ComboBox)named("comboBoxEncodingType"), 8);
                ((TabControl)named("tabControlPlanar")).SelectedIndex = 1;
                units = DialogKeys.Choose(form, (ComboBox)named("textBoxplandu"));
                // The two parallel labels are read as shown, to be compared with their resource
                // texts and colon signs.
                labels = named("labelstdparll1").Text + " " + named("labelstdparll2").Text;
                // values and boxes are parallel: values[i] goes into "textBox" + boxes[i], e.g.
                // 54.5 into textBoxstdparll1.
                string[] values = { "54.5", "56.25", "9.75", "55.125", "450000", "6100000" };
                string[] boxes = { "stdparll1", "stdparll2", "longcm", "latprjo", "feast", "fnorth" };
                for (int i = 0; i < boxes.Length; i++) named("textBox" + boxes[i]).Text = values[i];
                named("comboBoxellips").Text = "GRS 1980";
                named("textBoxsemiaxis").Text = "6378137";
                named("textBoxdenflat").Text = "298.257222101";
            });
            Assert.Equal("Lambert Conformal Conic", chosen);
            Assert.Equal(Autodesk.Map.Metadata.FGDC.ResourceMgr.Instance.GetString("HorizontalPlanar_Meters"), units);
            Assert.Equal(units, Text(metadata, "spref/horizsys/planar/planci/plandu"));
            Func<string, string> text = name => Autodesk.Map.Metadata.FGDC.ResourceMgr.Instance.GetString(name);
            Assert.Equal(text("StandardParallel1") + text("ColonSign") + " " + text("StandardParallel2") + text("ColonSign"), labels);
            // lambertc's children, in document order, must hold the six values in the order typed.
            Assert.Equal(new[] { "54.5", "56.25", "9.75", "55.125", "450000", "6100000" },
                metadata.Content.SelectNodes("spref/horizsys/planar/mapproj/lambertc/*").Cast<XmlNode>().Select(n => n.InnerText));

            // Audit is pressed on the editor's tool strip, then the row is read from a freshly
            // selected tree.
            MetadataTestSupport.All(editor).OfType<ToolStrip>().SelectMany(t => t.Items.Cast<ToolStripItem>()).Single(i => i.Name == "_tsbAudit").PerformClick();
            var row = (MetadataPropertyTreeNode)MetadataTestSupport.Find(Tab(editor, 3).RootNode, "horizsys");
            Assert.True(row.Valid, row.ErrorMessage);
        }
    }

    /// <summary>In the lists of the FGDC dialogs (their shared Save is the default button), each opened and moved one
    /// entry down by keys, Return takes the entry and keeps the dialog; Return in a box then presses Save, and the saved
    /// record holds the entries chosen.</summary>
    [Fact]
    public void ReturnInAnOpenListTakesTheEntryAndReturnInABoxSaves()
    {
        MetadataService service = Start();
        Metadata metadata = service.CreateMetadata(new Dictionary<string, object> { { "AUTOSYNC_TITLE", "Parcels" }, { "AUTOSYNC_FORMAT_NAME", "SDF" } });
        var chosen = new List<string>();
        var unsaved = new List<string>();
        // Finds a control by name anywhere in the dialog.
        Func<Form, string, Control> named = (form, name) => MetadataTestSupport.All(form).Single(c => c.Name == name);
        // Builds a dialog callback: each named list moves one entry down by keys, every Choose
        // answer is recorded, then Return is pressed in the given box with its text. A box whose
        // dialog stays open is recorded in unsaved.
        Func<string, string, string[], Action<Form>> choose = (box, text, lists) => form =>
        {
            // The latitude resolution box is used only after the geographic choice is checked.
            if (box == "textBoxLatitudeResolution") ((RadioButton)named(form, "radioButtonGeographic")).Checked = true;
            chosen.AddRange(lists.Select(name => DialogKeys.Choose(form, (ComboBox)named(form, name))));
            named(form, box).Text = text;
            named(form, box).Focus();
            DialogKeys.Press(named(form, box), Keys.Return);
            if (form.Visible) unsaved.Add(box);
        };
        using (MetadataEditor editor = service.CreateMetadataEditor())
        {
            editor.Metadata = metadata;
            // Tabs 3, 0 and 5 are spref, idinfo and distinfo; the format name variable fills the
            // standard order process that its list edits.
            EditInDialog(Show(editor, 3), "horizsys", "FGDCHorizontalEditor", choose("textBoxLatitudeResolution", "0.5", new[] { "comboBoxGeographicCoordinateUnits", "comboBoxhorizdn", "comboBoxellips" }));
            EditInDialog(Tab(editor, 0), "citeinfo", "FGDCCitationinfoEditor", choose("textBoxTitle", "Parcels", new[] { "comboBoxGeospatil" }));
            EditInDialog(Tab(editor, 0), "cntinfo", "FGDCContactinfoEditor", choose("textBoxCity", "Springfield", new[] { "comboBoxAddressType" }));
            EditInDialog(Tab(editor, 5), "stdorder", "FGDCStandardOrderProcessEditor", choose("textBoxFees", "none", new[] { "comboBoxFormatName" }));
        }
        // The six answers, in order (three horizontal lists, citation, contact, order process),
        // must equal what the document holds at these paths.
        Assert.Equal(chosen, new[] { "spref/horizsys/geograph/geogunit", "spref/horizsys/geodetic/horizdn", "spref/horizsys/geodetic/ellips", "idinfo/citation/citeinfo/geoform",
            "idinfo/ptcontac/cntinfo/cntaddr/addrtype", "distinfo/stdorder/digform/digtinfo/formname" }.Select(path => Text(metadata, path)));
        // Every Return in a box closed its dialog, so EditInDialog never needed its Save click.
        Assert.Empty(unsaved);
        Assert.Equal("0.5", Text(metadata, "spref/horizsys/geograph/latres"));
    }

    /// <summary>An offline option whose recording capacity has its units and no density list keeps its units when the
    /// standard order dialog saves another edit.</summary>
    [Fact]
    public void StandardOrderSavedKeepsTheRecordingCapacityUnitsOfAnOfflineOption()
    {
        MetadataService service = Start();
        Metadata metadata = service.CreateMetadata(new Dictionary<string, object> { { "AUTOSYNC_TITLE", "Parcels" }, { "AUTOSYNC_FORMAT_NAME", "SDF" } });
        // The option is added next to the existing digform content before the editor reads the
        // document.
        XmlNode digform = metadata.Content.SelectSingleNode("distinfo/stdorder/digform");
        XmlDocumentFragment option = metadata.Content.OwnerDocument.CreateDocumentFragment();
        // The recording capacity carries only its units, recdenu, and no density.
        option.InnerXml = "<digtopt><offoptn><offmedia>CD-ROM</offmedia><reccap><recdenu>megabytes</recdenu></reccap><recfmt>ISO 9660</recfmt></offoptn></digtopt>";
        digform.AppendChild(option);
        using (MetadataEditor editor = service.CreateMetadataEditor())
        {
            editor.Metadata = metadata;
            EditInDialog(Show(editor, 5), "stdorder", "FGDCStandardOrderProcessEditor",
                form => MetadataTestSupport.All(form).Single(c => c.Name == "textBoxFees").Text = "none");
        }
        Assert.Equal("none", Text(metadata, "distinfo/stdorder/fees"));
        Assert.Equal("megabytes", Text(metadata, "distinfo/stdorder/digform/digtopt/offoptn/reccap/recdenu"));
    }

    /// <summary>No to the citation dialog's unsaved-changes question (on Cancel after an edit), asked once, keeps the dialog
    /// usable with its edits: Return in a box then saves them.</summary>
    [Fact]
    public void NoToTheUnsavedChangesQuestionKeepsTheDialogUsable()
    {
        MetadataService service = Start();
        Metadata metadata = service.CreateMetadata(new Dictionary<string, object> { { "AUTOSYNC_TITLE", "Parcels" } });
        // asked counts the unsaved-changes questions answered; saved records whether Return closed
        // the dialog.
        int asked = 0;
        bool saved = false;
        using (MetadataEditor editor = service.CreateMetadataEditor())
        {
            editor.Metadata = metadata;
            EditInDialog(Show(editor, 0), "citeinfo", "FGDCCitationinfoEditor", form =>
            {
                Func<string, Control> named = name => MetadataTestSupport.All(form).Single(c => c.Name == name);
                named("textBoxEdition").Text = "2nd";
                // A second timer, because Cancel's question is modal: its Tick runs inside that
                // message box's loop and presses No.
                var no = new Timer { Interval = 200 };
                no.Tick += (s, e) =>
                {
                    Form box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == "MessageBoxForm" && f.Visible);
                    if (box != null && ++asked > 0) MetadataTestSupport.All(box).OfType<Button>().Single(b => b.Text == "No").PerformClick();
                };
                no.Start();
                ((Button)named("_btnCancel")).PerformClick();
                // Stopped once Cancel returns, so no later message box is answered.
                no.Stop();
                named("textBoxTitle").Text = "Parcels 2";
                named("textBoxTitle").Focus();
                // The dialog must still take keys after No: Return in the title box saves both
                // edits.
                DialogKeys.Press(named("textBoxTitle"), Keys.Return);
                saved = !form.Visible;
            });
        }
        // Exactly one question was asked.
        Assert.Equal(1, asked);
        Assert.True(saved, "Return did not save");
        Assert.Equal("2nd Parcels 2", Text(metadata, "idinfo/citation/citeinfo/edition") + " " + Text(metadata, "idinfo/citation/citeinfo/title"));
    }

    /// <summary>A citation picked (double-clicked) in the list its row's arrow shows reaches the document.</summary>
    [Fact]
    public void ACitationPickedInTheRowsListReachesTheDocument()
    {
        MetadataService service = Start();
        // Seeds the citation history before the editor opens, so the row's list has an entry shown
        // as Old map.
        HistoryHelper.AddToHistory("citeinfo", "Old map&&<citeinfo><title>Old map</title><edition>3rd</edition></citeinfo>", 10);
        Metadata metadata = service.CreateMetadata(new Dictionary<string, object> { { "AUTOSYNC_TITLE", "Parcels" } });
        using (MetadataEditor editor = service.CreateMetadataEditor())
        {
            editor.Metadata = metadata;
            MetadataPropertyTreeView view = Show(editor, 0);
            view.DataGridView.CurrentCell = view.DataGridView[1, MetadataTestSupport.Find(view.RootNode, "citeinfo").RowIndex];
            Assert.True(view.DataGridView.BeginEdit(true));
            ((DataGridViewCustomEditingControl)view.DataGridView.EditingControl).PerformEdit(0);
            ListBox list = Application.OpenForms.OfType<PopupWindow>().Single(f => f.Visible).Controls[0].Controls.OfType<ListBox>().Single();
            list.SelectedIndex = list.Items.IndexOf("Old map");
            // OnDoubleClick is called on the list with Old map selected, as a double-click would
            // pick it.
            typeof(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(list, new object[] { EventArgs.Empty });
            Assert.True(view.DataGridView.EndEdit());
        }
        // Title and edition both come from the picked history entry.
        Assert.Equal("Old map 3rd", Text(metadata, "idinfo/citation/citeinfo/title") + " " + Text(metadata, "idinfo/citation/citeinfo/edition"));
    }
}
