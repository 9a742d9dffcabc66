/*
 * Drives the plug-in's additions to the Layer Manager palette inside the host. Each test runs a
 * sample script, waits on an idle tick for the palette to show, and then clicks or inspects its
 * toolbars, menus, filter tree and layer list before closing it. The script reader answers the
 * prompts those clicks raise from a queue, which it uses once the script runs out. The
 * command-line output is then checked for created layers, saved and loaded filters and error
 * lines, with filter files written to one temporary path the class shares.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Autodesk.Aec;
using Autodesk.AutoCAD.LayerManager;
using CadHost;
using Xunit;

// The sample script opens the Layer Manager palette with the host's LAYER command; the plug-in's
// FirstRunESW handler adds its buttons and menu items. Its dialogs and the layer descriptions come
// from the native AecLayerManagerUI.arx (the architecture add-on stand-in's); the host's LAYERCLICK
// clicks on the palette as a user would, and the dialogs ask on the command line.
public class AecLayerManagerExTests
{
    static readonly string Plugin = typeof(AecLayerManagerEx).Assembly.Location;
    /// <summary>
    /// Scripts are read from the samples folder beside the plug-in assembly.
    /// </summary>
    static readonly string Samples = Path.Combine(Path.GetDirectoryName(Plugin), "samples");

    /// <summary>Runs the script; when the palette shows, drive uses it and the palette is closed.
    /// Returns what the command line showed.</summary>
    static string Layer(Action<LayerManagerControl> drive, string script = "LAYER.txt")
    {
        // Idle fires again on later ticks, so this flag keeps drive to a single run.
        bool driven = false;
        EventHandler user = (s, e) =>
        {
            // The palette is any visible form holding a LayerManagerControl. Until the script's
            // LAYER command shows one, none matches and the handler returns.
            Form palette = System.Windows.Forms.Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f.Controls.OfType<LayerManagerControl>().Any());
            if (palette == null || driven)
                return;
            driven = true;
            drive(palette.Controls.OfType<LayerManagerControl>().Single());
            // The palette is closed only after drive returns, so all of drive's clicks and reads
            // see it open.
            palette.Close();
        };
        StringWriter output = new StringWriter();
        // Subscribed before Host.Run because the palette appears during the run. It is removed in
        // finally, so a failing run leaves no handler behind for later tests.
        System.Windows.Forms.Application.Idle += user;
        // The script's filter file name is replaced with this class's temporary path, so saves and
        // loads use a file unique to the run.
        try { Host.Run(new[] { Plugin }, new Typing(File.ReadAllText(Path.Combine(Samples, script)).Replace("LayerFilters.xml", FilterFile)), output); }
        finally { System.Windows.Forms.Application.Idle -= user; }
        // Fails the test if the palette never showed, since the captured values would then stay
        // empty.
        Assert.True(driven);
        return output.ToString();
    }

    /// <summary>The script's lines, then the lines a drive types for the prompts of what it clicks.</summary>
    sealed class Typing : StringReader
    {
        /// <summary>
        /// Static and shared across tests. A drive enqueues answers just before the click that
        /// prompts for them.
        /// </summary>
        public static readonly System.Collections.Generic.Queue<string> Typed = new System.Collections.Generic.Queue<string>();

        public Typing(string script) : base(script) { }

        /// <summary>
        /// Script lines come first. Once the script is exhausted, queued answers are handed out one
        /// per call, and null after that ends input.
        /// </summary>
        public override string ReadLine() { return base.ReadLine() ?? (Typed.Count > 0 ? Typed.Dequeue() : null); }
    }

    /// <summary>
    /// The GUID in the name keeps other runs from sharing the file.
    /// </summary>
    static readonly string FilterFile = Path.Combine(Path.GetTempPath(), "layerfilters-" + Guid.NewGuid().ToString("N") + ".xml");

    [Fact]
    public void FirstRunAddsButtonsAndMenuItemsThenAsksTheNativeModuleForDescriptions()
    {
        // These are filled inside drive during the host's run and checked after Layer returns.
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
        // The plug-in's six buttons use image indices 2, 3, 4, 6, 7 and 8, followed by two entries
        // with no tooltip and image -1.
        Assert.Equal(new[] { "strLayerStandards:2", "strLayerKeyStyles:3", "strLayerKeyOverrides:4", "strLoadFilterGroups:6", "strSaveFilterGroups:7",
            "strNewStandardFilter:8", ":-1", ":-1" }, treeButtons);
        // Eleven images in the tree toolbar's list once the plug-in has added its own.
        Assert.Equal(11, images);
        // Hidden items are shown in parentheses. The five plug-in items after New Group Filter are
        // present but not visible.
        Assert.Equal(new[] { "Visibility", "Lock", "-", "New Properties Filter...", "New Group Filter",
            "(strLayerStandardsMenu)", "(strLayerKeyStylesMenu)", "(strLayerKeyOverridesMenu)", "(strLoadFilterGroupsMenu)", "(strSaveFilterGroupsMenu)",
            "-", "Rename", "strNewStandardFilterMenu", "Delete", "-", "Select Layers" }, treeMenu);
        Assert.Equal(new[] { "New Layer", "strNewStandardLayer", "Set Current" }, listButtons);
        Assert.Equal(new[] { "Set Current", "New Layer", "-", "Select All", "-", "strNewStandardLayerMenu", "strChangeLayerStandardMenu" }, listMenu);
        // The callback is registered, the descriptions are loaded (layer 0 follows no standard, so it has none).
        Assert.DoesNotContain("; error:", output);
    }

    [Fact]
    public void TheButtonsMakeLayersByTheStandardAndTheDialogsAskOnTheCommandLine()
    {
        string[] rows = null, standards = null;
        string output = Layer(control =>
        {
            // Each row as its name and its second column, which holds the layer's description.
            rows = ((ListView)control.Controls["LayerList"]).Items.Cast<ListViewItem>().Select(i => i.Text + ": " + i.SubItems[1].Text).ToArray();
            System.Windows.Forms.MenuItem changeStandard = control.ListContextMenu.MenuItems.Cast<System.Windows.Forms.MenuItem>().Single(m => m.Text == "strChangeLayerStandardMenu");
            // The submenu is read only after this select, which fills it with the drawing's layer
            // standards.
            changeStandard.PerformSelect();
            standards = changeStandard.MenuItems.Cast<System.Windows.Forms.MenuItem>().Select(m => m.Text + (m.Checked ? " checked" : "") + (m.Enabled ? "" : " disabled")).ToArray();
        }, "LAYERBUTTONS.txt");
        try
        {
            Assert.DoesNotContain("; error:", output);
            // By the fields, by a layer key with the Discipline override, and the description given.
            Assert.Contains("Description <Architectural Walls>: \nLayer A-WALL created.", output);
            Assert.Contains("Description <Structural Doors>: Structural doors\nLayer S-DOOR created.", output);
            Assert.Contains("1 layer filters saved.", output);
            // The saved file holds the field pattern of the filter the script made.
            Assert.Contains("<Field Name=\"Major\" Pattern=\"WALL\" />", File.ReadAllText(FilterFile));
            Assert.Contains("1 layer filters loaded.", output);
            // After the drawing's standard changed, each layer keeps its own; layer 0 follows neither.
            Assert.Equal(new[] { "0: ", "A-WALL: Architectural Walls", "S-DOOR: Structural doors", "A-FLOR: Architectural Floors" }, rows);
            // The current standard is checked, and the other one is listed but disabled.
            Assert.Equal(new[] { "AIA (256 Color) checked", "BS1192 Descriptive disabled" }, standards);
        }
        finally { File.Delete(FilterFile); }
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
            // At the start the standard-filter button is usable, but changing a layer's standard
            // is not, since no layer is in focus.
            Assert.True(standardFilter.Enabled);
            Assert.False(changeStandard.Enabled);

            // Focus and selection are both set before the change-standard item is checked again.
            layers.Items[0].Focused = true;
            layers.Items[0].Selected = true;
            Assert.True(changeStandard.Enabled);

            // Node 1 is the All Used Layers filter, as the next check confirms; with it current,
            // both items turn off.
            filters.SelectedNode = filters.Nodes[1];
            Assert.Equal("All Used Layers", control.LayerViewManager.CurrentFilter.Name);
            Assert.False(standardFilter.Enabled);
            Assert.False(changeStandard.Enabled);
        });
    }

    [Fact]
    public void ButtonsTakeAClickWhereTheyAreOnThePalette()
    {
        string[] rows = null;
        string output = Layer(control =>
        {
            // The list's own New Layer and the first button the plug-in inserts in the tree's toolbar, each pressed
            // at its middle on whatever control lies there, through that control's own mouse handling.
            foreach (ToolBar bar in new[] { control.ListToolBar, control.TreeToolBar })
            {
                // The button's rectangle is in toolbar coordinates. Adding the toolbar's location
                // puts the button's middle in the palette control's coordinates for
                // GetChildAtPoint.
                Rectangle button = bar.Buttons[0].Rectangle;
                Point at = bar.Location + (Size)button.Location + new Size(button.Width / 2, button.Height / 2);
                Control hit = control.GetChildAtPoint(at);
                // The event needs coordinates in hit's own client space, hence subtracting its
                // left and top.
                MouseEventArgs e = new MouseEventArgs(MouseButtons.Left, 1, at.X - hit.Left, at.Y - hit.Top, 0);
                foreach (string handler in new[] { "OnMouseDown", "OnMouseUp" })
                    typeof(Control).GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(hit, new object[] { e });
            }
            rows = ((ListView)control.Controls["LayerList"]).Items.Cast<ListViewItem>().Select(i => i.Text).ToArray();
        });
        // The list's New Layer added Layer1, and the tree's first plug-in button prompted for a
        // layer standard, as the output shows.
        Assert.Equal(new[] { "0", "Layer1" }, rows);
        Assert.Contains("Layer standard [", output);
    }

    [Fact]
    public void AMissingFileToLoadIsAskedAgainAndAClicksErrorKeepsThePaletteTakingClicks()
    {
        string[] rows = null;
        string output = Layer(control =>
        {
            Assembly forms = typeof(Control).Assembly;
            Type msg = forms.GetType("System.Windows.Forms.Msg");
            // PostMessage and the Msg enum are internal to Mono's System.Windows.Forms, so both
            // are looked up by name, and the overload is picked by its four parameter types.
            var post = forms.GetType("System.Windows.Forms.XplatUI").GetMethod("PostMessage", BindingFlags.NonPublic | BindingFlags.Static, null, new[] { typeof(IntPtr), msg, typeof(IntPtr), typeof(IntPtr) }, null);
            // Each entry is a tooltip and then the lines to type. The load of a missing file is
            // followed by an empty answer to the repeated prompt. The save goes into a folder that
            // does not exist, and New Layer then shows the palette still takes clicks after that
            // error.
            foreach (string[] click in new[] { new[] { "strLoadFilterGroups", "NoSuchFile.xml", "" }, new[] { "strSaveFilterGroups", Path.Combine("nodir", "f.xml") }, new[] { "New Layer" } })
            {
                // Answers are queued before the click, so the prompt it raises reads them through
                // Typing.
                click.Skip(1).ToList().ForEach(Typing.Typed.Enqueue);
                ToolBar bar = new[] { control.TreeToolBar, control.ListToolBar }.Single(b => b.Buttons.Cast<System.Windows.Forms.ToolBarButton>().Any(x => x.ToolTipText == click[0]));
                Rectangle button = bar.Buttons.Cast<System.Windows.Forms.ToolBarButton>().Single(b => b.ToolTipText == click[0]).Rectangle;
                // Screen coordinates, so the point can be made relative to whichever control ends
                // up receiving the messages.
                Point at = control.PointToScreen(bar.Location + (Size)button.Location + new Size(button.Width / 2, button.Height / 2));
                // The pointer's press and release, to the control holding the pointer, else to the one under it, as
                // Mono's X11 driver hands them on; the windows' own dispatch runs the handlers.
                var grab = new object[] { IntPtr.Zero, false, Rectangle.Empty };
                // GrabInfo writes its out parameters back into the grab array. A non-zero first
                // entry is the handle of the control holding the pointer.
                forms.GetType("System.Windows.Forms.XplatUI").GetMethod("GrabInfo", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, grab);
                Control hit = (IntPtr)grab[0] != IntPtr.Zero ? Control.FromHandle((IntPtr)grab[0]) : control.GetChildAtPoint(control.PointToClient(at));
                Point p = hit.PointToClient(at);
                foreach (int m in new[] { 0x201, 0x202 })
                    post.Invoke(null, new object[] { hit.Handle, Enum.ToObject(msg, m), (IntPtr)(m == 0x201 ? 1 : 0), (IntPtr)((p.Y << 16) | p.X) });
                // Dispatches the posted pair, so each click's handlers and prompts finish before
                // the next click is set up.
                System.Windows.Forms.Application.DoEvents();
            }
            rows = ((ListView)control.Controls["LayerList"]).Items.Cast<ListViewItem>().Select(i => i.Text).ToArray();
        }, "LAYERFILES.txt");
        // The missing file is reported and the prompt asked again, and the queued empty answer
        // ends it.
        Assert.Contains("Load Layer Filters: NoSuchFile.xml\nFile not found: NoSuchFile.xml\nLoad Layer Filters: \n", output);
        // The save into a missing folder appears as a command-line error line, not as a test
        // failure.
        Assert.Contains("; error: System.IO.DirectoryNotFoundException: ", output);
        Assert.Equal(new[] { "0", "Layer1" }, rows);
    }
}
