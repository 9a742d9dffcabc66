using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Autodesk.Map.Catalog;
using Autodesk.Map.Metadata;
using Xunit;
using static CatalogTestSupport;

public class ViewerCommandTests
{
    /// <summary>The drawing saved, a data store made beside it by 011 and added to its map project.</summary>
    static string Drawing(string name)
    {
        string folder = Path.Combine(Path.GetTempPath(), name + "-" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(folder);
        string dwg = Path.Combine(folder, "site.dwg");
        return "SAVEAS\n" + dwg + "\nCreateGMDefinitionSDF\nLL84\n";
    }

    // MAPMETADATAVIEWER shows the palette on the current drawing's map session; +MAPMETADATAVIEWER asks for a feature
    // source, schema, class and layer and selects that class in the drawing's tree, whose metadata is made from the
    // data store (its entity and attributes). The palette shows every control placed and named, the metadata page
    // filling its tab, its stylesheets listed by name; the drawing's title bar folds and unfolds its tree.
    [Fact]
    public void ViewerShowsTheDrawingAndSelectsTheFeatureClassAsked()
    {
        Start();
        string tree = null, selected = null, misplaced = null, stylesheets = null;
        bool browser = false, unfolded = false;
        Metadata metadata = null;
        WhenViewerShown(viewer =>
        {
            misplaced = MetadataTestSupport.Misplaced(viewer.FindForm());
            browser = Field<Control>(viewer, "_metadataBrowser").Width * 2 > viewer.Width;
            stylesheets = Field<ToolStripComboBox>(viewer, "_tscbbStylesheet").Items.Cast<object>().First().ToString();
            TreeView project = Field<TreeView>(viewer, "_tvCurrentProject");
            // The drawing's title bar clicked twice folds its tree and unfolds it to where it was.
            int height = project.Height;
            for (int i = 0; i < 2; i++)
                typeof(Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(Field<Label>(viewer, "_labCurrentDrawing"), new object[] { EventArgs.Empty });
            unfolded = project.Height == height;
            tree = Tree(project.Nodes);
            selected = project.SelectedNode == null ? null : project.SelectedNode.FullPath;
            var node = project.SelectedNode as ResourceTreeNode;
            if (node != null) metadata = node.Source.Storage.GetResourceMetadata(node.Source.Identifer, "FGDC", node.Source.Type);
        });
        string output = Run(Drawing("viewer") + Sample("MAPMETADATAVIEWER.txt"), Starter, Plugin);
        Assert.True(tree != null, output);
        Assert.True(selected != null, tree + output);
        Assert.True(misplaced == "", misplaced);
        Assert.True(browser, "the metadata page does not fill its tab");
        Assert.Equal("FGDC", stylesheets);
        Assert.True(unfolded, "the drawing's tree is not unfolded again");
        Assert.Contains("Feature Resources", tree);
        Assert.EndsWith("Default", selected);
        Assert.NotNull(metadata);
        Assert.Equal("Default", metadata.Content.SelectSingleNode("eainfo/detailed/enttyp/enttypl").InnerText);
    }

    // MAPMETADATAOPTIONS opens the metadata service's options dialog.
    [Fact]
    public void OptionsCommandOpensTheOptionsDialog()
    {
        Start();
        bool shown = false;
        WhenShown(f => f is MetadataOptionsEditor, f => shown = true);
        string output = Run(Sample("MAPMETADATAOPTIONS.txt"));
        Assert.True(shown, output);
    }

    // A drawing closed while the palette shows hides it until the next drawing becomes current, which shows it
    // again; hidden by the user after that, the palette stays hidden on later drawing switches.
    [Fact]
    public void PaletteHiddenByTheUserStaysHiddenOnTheNextDrawing()
    {
        Start();
        bool shownAgain = false, forced = true;
        // The host's document event, raised as the CAD program raises it on closing or switching drawings.
        Action<string> raise = name =>
        {
            object documents = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager;
            ((Delegate)documents.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(documents)).DynamicInvoke(documents, null);
        };
        WhenViewerShown(viewer =>
        {
            raise("DocumentDestroyed");
            raise("DocumentBecameCurrent");
            shownAgain = MetadataCatalogExtApp.PaletteSet.Visible;
            MetadataCatalogExtApp.PaletteSet.Visible = false;
            raise("DocumentBecameCurrent");
            forced = MetadataCatalogExtApp.PaletteSet.Visible;
        });
        string output = Run("MAPMETADATAVIEWER\n");
        Assert.True(shownAgain, output);
        Assert.False(forced, "the palette the user hid is shown again on a drawing switch");
    }

    // Export (from the tree of a drawing opened from its file) writes the selected resource's metadata into the folder the export dialog
    // names, one file named after the resource.
    [Fact]
    public void ExportWritesTheSelectedResourcesMetadataToTheFolder()
    {
        Start();
        string target = Path.Combine(Path.GetTempPath(), "export-" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(target);
        WhenViewerShown(viewer =>
        {
            TreeView project = Field<TreeView>(viewer, "_tvCurrentProject");
            project.Focus();
            project.SelectedNode = Node(project.Nodes, project.Nodes[0].Text, "Feature Resources");
            WhenShown(f => f is ExportResourceDialog, f =>
            {
                var dialog = (ExportResourceDialog)f;
                dialog.ExportPath = target;
                All(dialog).OfType<CheckBox>().Single(c => c.Name == "_cbSelected").Checked = true;
                All(dialog).OfType<Button>().Single(b => b.Name == "_btnOk").PerformClick();
            });
            Field<ToolStripItem>(viewer, "_tsbExportResource").PerformClick();
        });
        string drawing = Path.Combine(target, "site.dwg");
        string output = Run("SAVEAS\n" + drawing + "\nOPEN\n" + drawing + "\nMAPMETADATAVIEWER\n");
        string file = Path.Combine(target, "Feature Resources.xml");
        Assert.True(File.Exists(file), output);
        Metadata exported = Autodesk.Map.Catalog.Resource.MetadataStorage.Load(file).GetMetadata("FGDC");
        Assert.Equal("Feature Resources", exported.Content.SelectSingleNode("idinfo/citation/citeinfo/title").InnerText);
    }

    // Import takes a metadata file onto the resource selected in the drawing's tree (opened directly: the file's
    // metadata replaces the resource's), then lists what it took; both dialogs show every control placed and named.
    [Fact]
    public void ImportPutsTheFilesMetadataOnTheSelectedResource()
    {
        Start();
        string file = Path.Combine(Path.GetTempPath(), "import-" + Guid.NewGuid().ToString("N") + ".xml");
        Metadata parcels = MetadataService.Instance.CreateMetadata(new System.Collections.Generic.Dictionary<string, object> { { MetadataConstants.AUTOSYNC_TITLE, "Parcels" } });
        var storage = new Autodesk.Map.Catalog.Resource.MetadataStorage();
        storage.SetMetadata(parcels);
        storage.Save(file);
        Metadata imported = null;
        string listed = null, misplaced = null;
        WhenViewerShown(viewer =>
        {
            TreeView project = Field<TreeView>(viewer, "_tvCurrentProject");
            project.Focus();
            var node = (ResourceTreeNode)Node(project.Nodes, project.Nodes[0].Text, "Feature Resources");
            project.SelectedNode = node;
            // The file dialog: the file typed as its name, then Open.
            WhenShown(f => f.Modal && !(f is ImportResourceDialog) && !(f is ImportMetadataInfoDialog), f =>
            {
                WhenShown(g => g is ImportResourceDialog, g =>
                {
                    misplaced = MetadataTestSupport.Misplaced(g);
                    All(g).OfType<Button>().Single(b => b.Text == "OK").PerformClick();
                });
                WhenShown(g => g is ImportMetadataInfoDialog, g =>
                {
                    misplaced += MetadataTestSupport.Misplaced(g);
                    listed = string.Join(",", All(g).OfType<ListBox>().Single().Items.Cast<object>());
                });
                All(f).OfType<ComboBox>().First(c => c.DropDownStyle == ComboBoxStyle.DropDown).Text = file;
                All(f).OfType<Button>().First(b => b.Text.Replace("&", "") == "Open").PerformClick();
            });
            Field<ToolStripItem>(viewer, "_tsbImportResource").PerformClick();
            imported = node.Source.Storage.GetResourceMetadata(node.Source.Identifer, "FGDC", node.Source.Type);
        });
        string output = Run("MAPMETADATAVIEWER\n");
        Assert.True(imported != null, output);
        Assert.Equal("Parcels", imported.Content.SelectSingleNode("idinfo/citation/citeinfo/title").InnerText);
        Assert.Equal("Feature Resources (FGDC)", listed);
        Assert.True(misplaced == "", misplaced);
    }
}
