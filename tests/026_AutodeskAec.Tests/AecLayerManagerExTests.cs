using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Autodesk.Aec;
using Autodesk.AutoCAD.LayerManager;
using CadHost;
using Xunit;

// The sample script opens the Layer Manager palette with the host's LAYER command; the plug-in's
// FirstRunESW handler adds its buttons and menu items. Its dialogs and the layer descriptions come
// from the native AecLayerManagerUI.arx, which is not here.
public class AecLayerManagerExTests
{
    static readonly string Plugin = typeof(AecLayerManagerEx).Assembly.Location;
    static readonly string Sample = File.ReadAllText(Path.Combine(Path.GetDirectoryName(Plugin), "samples", "LAYER.txt"));

    /// <summary>Runs the script; when the palette shows, drive uses it and the palette is closed.
    /// Returns what the command line showed.</summary>
    static string Layer(Action<LayerManagerControl> drive)
    {
        bool driven = false;
        EventHandler user = (s, e) =>
        {
            Form palette = System.Windows.Forms.Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f.Controls.OfType<LayerManagerControl>().Any());
            if (palette == null || driven)
                return;
            driven = true;
            drive(palette.Controls.OfType<LayerManagerControl>().Single());
            palette.Close();
        };
        StringWriter output = new StringWriter();
        System.Windows.Forms.Application.Idle += user;
        try { Host.Run(new[] { Plugin }, new StringReader(Sample), output); }
        finally { System.Windows.Forms.Application.Idle -= user; }
        Assert.True(driven);
        return output.ToString();
    }

    [Fact]
    public void FirstRunAddsButtonsAndMenuItemsThenAsksTheNativeModuleForDescriptions()
    {
        string[] treeButtons = null, treeMenu = null, listButtons = null, listMenu = null;
        int images = 0;
        string output = Layer(control =>
        {
            treeButtons = control.TreeToolBar.Buttons.Cast<System.Windows.Forms.ToolBarButton>().Select(b => b.ToolTipText + ":" + b.ImageIndex).ToArray();
            treeMenu = control.TreeContextMenu.MenuItems.Cast<System.Windows.Forms.MenuItem>().Select(m => m.Visible ? m.Text : "(" + m.Text + ")").ToArray();
            listButtons = control.ListToolBar.Buttons.Cast<System.Windows.Forms.ToolBarButton>().Select(b => b.ToolTipText).ToArray();
            listMenu = control.ListContextMenu.MenuItems.Cast<System.Windows.Forms.MenuItem>().Select(m => m.Text).ToArray();
            images = control.TreeToolBar.ImageList.Images.Count;
        });
        Assert.Equal(new[] { "strLayerStandards:2", "strLayerKeyStyles:3", "strLayerKeyOverrides:4", "strLoadFilterGroups:6", "strSaveFilterGroupsMenu:7",
            "strNewStandardFilter:8", ":-1", ":-1" }, treeButtons);
        Assert.Equal(11, images);
        Assert.Equal(new[] { "Visibility", "Lock", "-", "New Properties Filter...", "New Group Filter",
            "(strLayerStandardsMenu)", "(strLayerKeyStylesMenu)", "(strLayerKeyOverridesMenu)", "(strLoadFilterGroupsMenu)", "(strSaveFilterGroups)",
            "-", "Rename", "strNewStandardFilterMenu", "Delete", "-", "Select Layers" }, treeMenu);
        Assert.Equal(new[] { "New Layer", "strNewStandardLayer", "Set Current" }, listButtons);
        Assert.Equal(new[] { "Set Current", "New Layer", "-", "Select All", "-", "strNewStandardLayerMenu", "strChangeLayerStandardMenu" }, listMenu);
        // When the plug-in registers its callback, loads the descriptions, is asked for layer 0's
        // and clears its callback at the end.
        Assert.Equal(4, output.Split('\n').Count(l => l.StartsWith("; error: System.DllNotFoundException: AecLayerManagerUI.arx")));
    }

    [Fact]
    public void StandardFilterNeedsAFilterThatNestsAndChangeStandardALayerInFocus()
    {
        Layer(control =>
        {
            System.Windows.Forms.ToolBarButton standardFilter = control.TreeToolBar.Buttons.Cast<System.Windows.Forms.ToolBarButton>().Single(b => b.ToolTipText == "strNewStandardFilter");
            System.Windows.Forms.MenuItem changeStandard = control.ListContextMenu.MenuItems.Cast<System.Windows.Forms.MenuItem>().Single(m => m.Text == "strChangeLayerStandardMenu");
            TreeView filters = (TreeView)control.Controls["FilterTree"];
            ListView layers = (ListView)control.Controls["LayerList"];
            Assert.True(standardFilter.Enabled);
            Assert.False(changeStandard.Enabled);

            layers.Items[0].Focused = true;
            layers.Items[0].Selected = true;
            Assert.True(changeStandard.Enabled);

            filters.SelectedNode = filters.Nodes[1];
            Assert.Equal("All Used Layers", control.LayerViewManager.CurrentFilter.Name);
            Assert.False(standardFilter.Enabled);
            Assert.False(changeStandard.Enabled);
        });
    }
}
