using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using Autodesk.Map.Metadata;
using Autodesk.Map.Metadata.Common.UI;
using Xunit;

/// <summary>The FGDC editors laid out as their designer resources place them, each opened from its row in the metadata editor.</summary>
public class FGDCEditorLayoutTests
{
    // Visible controls outside their container's client (or scrolled) area, overlapping visible siblings,
    // captionless, cut or too low buttons, labels, radio buttons and check boxes (pages the code stacks, all filling their
    // container, show the front one; the description pane is 061's).
    static void Check(Control c, string path, List<string> faults)
    {
        // A scrolling container scrolls its content up and down; across, what passes its client area is cut.
        ScrollableControl scroll = c as ScrollableControl;
        Rectangle area = scroll != null && scroll.AutoScroll ? new Rectangle(0, scroll.DisplayRectangle.Y, c.ClientSize.Width, scroll.DisplayRectangle.Height) : c.ClientRectangle;
        List<Control> shown = c.Controls.Cast<Control>().Where(k => k.Visible).ToList();
        for (int i = 0; i < shown.Count; i++)
        {
            Control k = shown[i];
            string at = path + "/" + (k.Name == "" ? k.GetType().Name : k.Name);
            if (!area.Contains(k.Bounds)) faults.Add(at + " " + k.Bounds + " outside " + area);
            if ((k is ButtonBase || k is Label) && k.Height > 2 && (k.Text.Trim() == "" || k.Height < 17 || Wide(k) > k.Width))
                faults.Add(at + " caption '" + k.Text + "' " + k.Size + " needs " + Wide(k));
            foreach (Control other in shown.Skip(i + 1).Where(o => o.Bounds.IntersectsWith(k.Bounds) && !(o.Dock == DockStyle.Fill && k.Dock == DockStyle.Fill)))
                faults.Add(at + " " + k.Bounds + " overlaps " + other.Name + " " + other.Bounds);
            if (!(k is ElementDescriptorViewer)) Check(k, at, faults);
        }
    }

    // Checks the dialog as it shows, then with each choice of its radio buttons and each page of its tab controls
    // shown in turn, and so on for the choices and pages that appear with them.
    static void Explore(Form form, string state, List<string> faults, HashSet<Control> done)
    {
        for (int i = 0; i < 3; i++) Application.DoEvents();
        Check(form, form.Name + state, faults);
        // What shows now is taken here; a choice's own exploration takes what appears with it.
        List<Control> here = MetadataTestSupport.All(form).Where(c => (c is RadioButton || c is TabControl || c is ComboBox) && c.Visible && !done.Contains(c)).OrderBy(c => -Depth(c)).ToList();
        done.UnionWith(here);
        foreach (Control c in here.Where(c => c.Visible))
        {
            TabControl tabs = c as TabControl;
            ComboBox list = c as ComboBox;
            if (list != null) for (int i = 0; i < list.Items.Count; i++) { list.SelectedIndex = i; Explore(form, state + "/" + list.Name + "=" + list.Text, faults, done); }
            else if (tabs == null) { ((RadioButton)c).Checked = true; Explore(form, state + "/" + c.Name, faults, done); }
            else for (int i = 0; i < tabs.TabCount; i++) { tabs.SelectedIndex = i; Explore(form, state + "/" + tabs.TabPages[i].Name, faults, done); }
        }
    }

    // Starts the dialog of the given type, checks it when it shows and saves it.
    static void Open(string dialogType, List<string> faults, Action start)
    {
        Form shown = null;
        var timer = new Timer { Interval = 200 };
        timer.Tick += (s, e) =>
        {
            shown = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.GetType().Name == dialogType && f.Visible);
            if (shown == null) return;
            timer.Stop();
            List<string> found = new List<string>();
            Explore(shown, "", found, new HashSet<Control>());
            if (shown.Text == "") found.Add(dialogType + " has no title");
            faults.AddRange(found.Distinct());
            MetadataTestSupport.All(shown).OfType<Button>().Single(b => b.Name == "_btnSave").PerformClick();
        };
        timer.Start();
        start();
        Assert.True(shown != null, dialogType);
    }

    // The width the caption needs: its text, and the check mark of a choice.
    static int Wide(Control k) { return TextRenderer.MeasureText(k.Text, k.Font, Size.Empty, TextFormatFlags.NoPadding).Width + (k is RadioButton || k is CheckBox ? 26 : 0); }

    static int Depth(Control c) { return c.Parent == null ? 0 : 1 + Depth(c.Parent); }

    static IEnumerable<PropertyTreeNode> Nodes(PropertyTreeNode node) { return new[] { node }.Concat(node.Nodes.Cast<PropertyTreeNode>().SelectMany(Nodes)); }

    [Fact]
    public void EveryEditorOfTheCustomRowsShowsItsControlsPlacedAndCaptioned()
    {
        MetadataService service = MetadataTestSupport.Start("FGDC");
        Metadata metadata = service.CreateMetadata(new Dictionary<string, object> { { "AUTOSYNC_TITLE", "Parcels" } });
        // A document with an attribute and a distributor, as one read from a data store's description (the tree shows what the document holds).
        XmlDocumentFragment sections = metadata.Content.OwnerDocument.CreateDocumentFragment();
        sections.InnerXml = "<eainfo><detailed><enttyp><enttypl>Parcels</enttypl><enttypd /><enttypds /></enttyp><attr><attrlabl>Use</attrlabl>"
            + "<attrdef /><attrdefs /><attrdomv /></attr></detailed></eainfo><distinfo><stdorder><nondig /></stdorder></distinfo>";
        metadata.Content.InsertBefore(sections, metadata.Content.SelectSingleNode("metainfo"));
        List<string> faults = new List<string>();
        using (MetadataEditor editor = service.CreateMetadataEditor())
        {
            editor.Metadata = metadata;
            editor.InitializeUI();
            editor.Size = new Size(600, 500);
            editor.Show();
            Application.DoEvents();
            foreach (var row in new[] { Tuple.Create(0, "citeinfo", "FGDCCitationinfoEditor"), Tuple.Create(0, "cntinfo", "FGDCContactinfoEditor"),
                Tuple.Create(2, "spdoinfo", "FGDCSpatialDataOrganizationInfoEditor"), Tuple.Create(3, "horizsys", "FGDCHorizontalEditor"),
                Tuple.Create(4, "attrdomv", "FGDCAttributeDomainValuesEditor"), Tuple.Create(5, "stdorder", "FGDCStandardOrderProcessEditor") })
            {
                MetadataTestSupport.All(editor).OfType<TabStrip>().Single().SelectedIndex = row.Item1;
                MetadataPropertyTreeView view = MetadataTestSupport.All(editor).OfType<MetadataPropertyTreeView>().Single();
                PropertyTreeNode node = Nodes(view.RootNode).First(n => n.Name == row.Item2 && n.DataType == PropertyTreeNodeDataType.Customized);
                view.DataGridView.CurrentCell = view.DataGridView[1, node.RowIndex];
                Assert.True(view.DataGridView.BeginEdit(true), row.Item2);
                Open(row.Item3, faults, () => ((DataGridViewCustomEditingControl)view.DataGridView.EditingControl).PerformEdit(-1));
                view.DataGridView.EndEdit();
            }
        }
        // The property tree edits a time period as text; the handler opens its dialog for a timeinfo cell.
        XmlElement timeinfo = new XmlDocument().CreateElement("timeinfo");
        Open("FGDCTimeinfoEditor", faults, () => new Autodesk.Map.Metadata.FGDC.Custom.Dialog.FGDCCustomEditorHandler("timeinfo").StartEdit(null, new DataGridViewCustomEditingValue("", timeinfo), 0));
        Assert.True(faults.Count == 0, string.Join(Environment.NewLine, faults));
    }
}
