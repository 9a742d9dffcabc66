using System;
using System.IO;
using System.Linq;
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
    // data store (its entity and attributes).
    [Fact]
    public void ViewerShowsTheDrawingAndSelectsTheFeatureClassAsked()
    {
        Start();
        string tree = null, selected = null;
        Metadata metadata = null;
        WhenViewerShown(viewer =>
        {
            TreeView project = Field<TreeView>(viewer, "_tvCurrentProject");
            tree = Tree(project.Nodes);
            selected = project.SelectedNode == null ? null : project.SelectedNode.FullPath;
            var node = project.SelectedNode as ResourceTreeNode;
            if (node != null) metadata = node.Source.Storage.GetResourceMetadata(node.Source.Identifer, "FGDC", node.Source.Type);
        });
        string output = Run(Drawing("viewer") + Sample("MAPMETADATAVIEWER.txt"), Starter, Plugin);
        Assert.True(tree != null, output);
        Assert.True(selected != null, tree + output);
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
}
