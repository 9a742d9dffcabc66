using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Autodesk.Map.Catalog;
using Autodesk.Map.Catalog.Resource;
using Autodesk.Map.Metadata;
using Autodesk.Map.Metadata.Common.UI;
using Autodesk.Map.Metadata.Dialog;
using Xunit;
using static CatalogTestSupport;

/// <summary>The viewer's actions on a connected folder (two data files, one with its metadata beside it) and on the drawing.</summary>
public class ViewerActionTests
{
    static string Folder()
    {
        string folder = Path.Combine(Path.GetTempPath(), "shortcut-" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(folder);
        File.WriteAllBytes(Path.Combine(folder, "rivers.sdf"), new byte[2048]);
        File.WriteAllBytes(Path.Combine(folder, "roads.sdf"), new byte[4096]);
        Metadata rivers = MetadataService.Instance.CreateMetadata(new Dictionary<string, object> { { MetadataConstants.AUTOSYNC_TITLE, "rivers.sdf" } });
        MetadataService.Instance.XmlService.CreateMissingXmlElement("metadata/idinfo/descript/abstract", rivers.Content);
        rivers.Content.SelectSingleNode("idinfo/descript/abstract").InnerText = "The county's rivers";
        MetadataStorage storage = new MetadataStorage();
        storage.SetMetadata(rivers);
        storage.Save(Path.Combine(folder, "rivers.sdf.mtd"));
        return folder;
    }

    static void Click(MetadataViewer viewer, string item)
    {
        Field<ToolStripItem>(viewer, item).PerformClick();
    }

    /// <summary>Connects the folder through the folder button, answering the folder dialog with it.</summary>
    static TreeNode Connect(MetadataViewer viewer, string folder)
    {
        WhenShown(f => f.Modal, f =>
        {
            for (Type t = f.GetType(); t != null; t = t.BaseType)
                foreach (FieldInfo field in t.GetFields(BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance))
                {
                    var dialog = field.GetValue(f) as FolderBrowserDialog;
                    if (dialog != null) dialog.SelectedPath = folder;
                }
            f.DialogResult = DialogResult.OK;
        });
        Click(viewer, "_tsbAddFolderShotcut");
        return Node(Field<TreeView>(viewer, "_tvFolderShotcut").Nodes, Path.GetFullPath(folder));
    }

    /// <summary>Clicks the node in its tree: the tree takes the focus, the node the selection.</summary>
    static void Select(MetadataViewer viewer, TreeNode node)
    {
        node.TreeView.Focus();
        node.TreeView.SelectedNode = node;
    }

    static Metadata Saved(string file)
    {
        return MetadataStorage.Load(file + MetadataConstants.METADATA_FILE_EXTENSION).GetMetadata("FGDC");
    }

    // The folder connects as a shortcut: its files are listed without their metadata files, and the folder is kept
    // in the catalog's configuration; selecting a file without metadata makes its metadata from the file and keeps it
    // beside the file.
    [Fact]
    public void ConnectedFolderListsItsFilesAndSelectingOneMakesItsMetadata()
    {
        Start();
        string folder = Folder();
        string listed = null;
        WhenViewerShown(viewer =>
        {
            TreeNode root = Connect(viewer, folder);
            listed = string.Join(",", root.Nodes.Cast<TreeNode>().Select(n => n.Text));
            Select(viewer, Node(root.Nodes, "roads.sdf"));
        });
        string output = Run("MAPMETADATAVIEWER\n");
        Assert.Equal("rivers.sdf,roads.sdf", listed);
        Assert.Contains(Path.GetFullPath(folder), File.ReadAllText(ResourceStorageManager.CONFIGURATION_FILE));
        Metadata roads = Saved(Path.Combine(folder, "roads.sdf"));
        Assert.True(roads != null, output);
        Assert.Equal("roads.sdf", roads.Content.SelectSingleNode("idinfo/citation/citeinfo/title").InnerText);
    }

    // Copy on one file and paste on another gives the second the first's metadata with its own values.
    [Fact]
    public void CopiedMetadataIsPastedWithTheTargetsValues()
    {
        Start();
        string folder = Folder();
        WhenViewerShown(viewer =>
        {
            TreeNode root = Connect(viewer, folder);
            Select(viewer, Node(root.Nodes, "rivers.sdf"));
            Click(viewer, "_ctsmiCopyMetadata");
            Select(viewer, Node(root.Nodes, "roads.sdf"));
            Click(viewer, "_ctsmiPasteMetadata");
        });
        string output = Run("MAPMETADATAVIEWER\n");
        Metadata roads = Saved(Path.Combine(folder, "roads.sdf"));
        Assert.True(roads != null, output);
        Assert.Equal("The county's rivers", roads.Content.SelectSingleNode("idinfo/descript/abstract").InnerText);
        Assert.Equal("roads.sdf", roads.Content.SelectSingleNode("idinfo/citation/citeinfo/title").InnerText);
    }

    // Edit opens the metadata editor on the selected file's metadata, every control placed and named and the property
    // tree taking most of its height; a value changed in its property tree is kept beside the file on OK. The editor
    // opened again (it is reused; its metadata set while hidden) shows the page of the tab clicked first, Spatial
    // Reference, where the page left on Data Quality covered it.
    [Fact]
    public void EditedMetadataIsKeptOnOk()
    {
        Start();
        string folder = Folder();
        string misplaced = null;
        int treeHeight = 0, editorHeight = 0;
        bool reopened = false;
        WhenViewerShown(viewer =>
        {
            TreeNode root = Connect(viewer, folder);
            Select(viewer, Node(root.Nodes, "roads.sdf"));
            WhenShown(f => f is MetadataEditor && ((MetadataEditor)f).RootNode != null, f =>
            {
                var editor = (MetadataEditor)f;
                All(editor).OfType<TabStrip>().Single().SelectedIndex = Array.IndexOf(MetadataService.Instance.Handler.GetMetadtaTabs(editor.RootNode), "idinfo");
                MetadataPropertyTreeView view = All(editor).OfType<MetadataPropertyTreeView>().Single();
                misplaced = MetadataTestSupport.Misplaced(editor);
                treeHeight = view.Height;
                editorHeight = editor.ClientSize.Height;
                Assert.True(view.CommitValue(FindNode(view.RootNode, "abstract"), "Roads and streets"));
                ClickTab(editor, "dataqual");
                All(editor).OfType<Button>().Single(b => b.Name == "_btnOk").PerformClick();
            });
            Click(viewer, "_tsbEditMetadata");
            WhenShown(f => f is MetadataEditor, f =>
            {
                TabControl tabs = ClickTab((MetadataEditor)f, "spref");
                // What the pointer reaches in the middle of the page.
                Control at = f;
                Point screen = tabs.PointToScreen(new Point(tabs.DisplayRectangle.X + tabs.DisplayRectangle.Width / 2, tabs.DisplayRectangle.Y + 40));
                for (Control k; (k = at.GetChildAtPoint(at.PointToClient(screen), GetChildAtPointSkip.Invisible)) != null; at = k) { }
                for (; at != null && !(at is MetadataPropertyTreeView); at = at.Parent) { }
                reopened = at != null && FindNode(((MetadataPropertyTreeView)at).RootNode, "horizsys") != null;
                All(f).OfType<Button>().Single(b => b.Name == "_btnOk").PerformClick();
            });
            Click(viewer, "_tsbEditMetadata");
        });
        string output = Run("MAPMETADATAVIEWER\n");
        Assert.True(reopened, "the Spatial Reference tab of the reopened editor shows no property tree");
        Assert.True(misplaced == "", misplaced);
        Assert.True(treeHeight > editorHeight / 2, treeHeight + " of " + editorHeight);
        Assert.Equal("Roads and streets", Saved(Path.Combine(folder, "roads.sdf")).Content.SelectSingleNode("idinfo/descript/abstract").InnerText);
    }

    /// <summary>Clicks the tab of the section in the editor's tab strip.</summary>
    static TabControl ClickTab(MetadataEditor editor, string section)
    {
        TabControl tabs = All(editor).OfType<TabControl>().First();
        Rectangle tab = tabs.GetTabRect(Array.IndexOf(MetadataService.Instance.Handler.GetMetadtaTabs(editor.RootNode), section));
        Pointer.Click(editor, tabs.PointToScreen(new Point(tab.X + tab.Width / 2, tab.Y + tab.Height / 2)));
        Application.DoEvents();
        return tabs;
    }

    static PropertyTreeNode FindNode(PropertyTreeNode node, string name)
    {
        if (node.Name == name) return node;
        foreach (PropertyTreeNode child in node.Nodes)
        {
            PropertyTreeNode found = FindNode(child, name);
            if (found != null) return found;
        }
        return null;
    }

    // Make template names the template after the file (numbered when that name is taken) and saves the file's
    // metadata as a template of the current profile.
    [Fact]
    public void TemplateIsMadeFromTheSelectedFilesMetadata()
    {
        Start();
        string folder = Folder();
        string offered = null;
        WhenViewerShown(viewer =>
        {
            TreeNode root = Connect(viewer, folder);
            Select(viewer, Node(root.Nodes, "rivers.sdf"));
            WhenShown(f => f is MetadataTemplateCreateDialog, f =>
            {
                offered = ((MetadataTemplateCreateDialog)f).TemplateName;
                All(f).OfType<Button>().Single(b => b.DialogResult != DialogResult.Cancel).PerformClick();
            });
            Click(viewer, "_tsbMakeTemplate");
        });
        string output = Run("MAPMETADATAVIEWER\n");
        Assert.Equal("rivers.sdf", offered);
        string[] templates = Directory.Exists(MetadataConstants.METADATA_TEMPLATE_DIRECTORY) ? Directory.GetFiles(MetadataConstants.METADATA_TEMPLATE_DIRECTORY, "*.xml") : new string[0];
        Assert.True(templates.Length == 1, output);
        Assert.Contains("The county's rivers", File.ReadAllText(templates[0]));
        Assert.Contains("Name=\"rivers.sdf\"", File.ReadAllText(MetadataConstants.METADATA_CONFIGURATION_FILE_NEW));
    }

    // A connected folder is connected again at the next start; disconnecting it drops it from the configuration.
    [Fact]
    public void RegisteredFolderReturnsAtStartUntilDisconnected()
    {
        Start();
        string folder = Folder();
        WhenViewerShown(viewer => Connect(viewer, folder));
        Run("MAPMETADATAVIEWER\n");
        Restart();
        string again = null;
        WhenViewerShown(viewer =>
        {
            TreeNode root = Node(Field<TreeView>(viewer, "_tvFolderShotcut").Nodes, Path.GetFullPath(folder));
            again = root.Nodes.Count + " files";
            Select(viewer, root);
            Click(viewer, "_tsbRemoveFolderShotcut");
        });
        string output = Run("MAPMETADATAVIEWER\n");
        Assert.True("2 files" == again, output);
        Assert.DoesNotContain(Path.GetFullPath(folder), File.ReadAllText(ResourceStorageManager.CONFIGURATION_FILE));
    }

    // What an export takes: the selected resource whatever its kind; else feature sources and class definitions by
    // their options, coordinate systems always, folders and documents never.
    [Fact]
    public void ExportFilterTakesKindsByItsOptions()
    {
        Func<ResourceType, ResourceExportFilter, bool> takes = (type, filter) => filter.CanExport(new Autodesk.Map.Catalog.Resource.Resource(null, new ResourceURI("file", "", "a", "a"), type));
        var none = new ResourceExportFilter();
        var sources = new ResourceExportFilter { IsExportFeatureSource = true };
        var classes = new ResourceExportFilter { IsExportObjectClass = true };
        var selected = new ResourceExportFilter { IsExportSelected = true };
        Assert.True(takes(ResourceType.MXHCoordinateSystem, none));
        Assert.False(takes(ResourceType.FeatureConnectionResource, none));
        Assert.True(takes(ResourceType.FeatureConnectionResource, sources));
        Assert.False(takes(ResourceType.FeatureConnectionResource, classes));
        Assert.True(takes(ResourceType.ObjectClassResource, classes));
        Assert.False(takes(ResourceType.FolderResource, sources));
        Assert.True(takes(ResourceType.FolderResource, selected));
    }

    // Refresh on a folder reads it again: a file made since shows, with the files already listed.
    [Fact]
    public void RefreshListsAFileMadeSince()
    {
        Start();
        string folder = Folder();
        string listed = null;
        WhenViewerShown(viewer =>
        {
            TreeNode root = Connect(viewer, folder);
            File.WriteAllBytes(Path.Combine(folder, "lakes.sdf"), new byte[16]);
            Select(viewer, root);
            Click(viewer, "_tsmiRefreshResource");
            root = Node(Field<TreeView>(viewer, "_tvFolderShotcut").Nodes, Path.GetFullPath(folder));
            listed = string.Join(",", root.Nodes.Cast<TreeNode>().Select(n => n.Text));
        });
        string output = Run("MAPMETADATAVIEWER\n");
        Assert.True("lakes.sdf,rivers.sdf,roads.sdf" == listed, output + listed);
    }
}
