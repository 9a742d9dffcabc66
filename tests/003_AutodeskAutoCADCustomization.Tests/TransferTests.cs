using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Autodesk.AutoCAD.Customization;
using Xunit;

// The editor as a user works it, on a copy of the main file: the Transfer tab's buttons clicked where they
// show, and a shortcut key's command and keys in the property grid, with the plug-in's strings read.
public class TransferTests : IDisposable
{
    static readonly string Bin = Path.GetDirectoryName(typeof(TransferTests).Assembly.Location);
    static readonly MethodInfo WndProc = typeof(Control).GetMethod("WndProc", BindingFlags.NonPublic | BindingFlags.Instance);
    readonly string dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "cuixfer-" + Guid.NewGuid().ToString("N"))).FullName;
    string MainFile { get { return Path.Combine(dir, "quadator.cuix"); } }

    public TransferTests() { File.Copy(Path.Combine(Bin, "support", "quadator.cuix"), MainFile); }

    public void Dispose() { Directory.Delete(dir, true); }

    /// <summary>Runs the command through CadHost; each form on screen goes to the handler while it runs.</summary>
    void Run(string command, Action<Form> onForm)
    {
        EventHandler idle = (s, e) => Application.OpenForms.Cast<Form>().Where(f => f.Visible).ToList().ForEach(onForm);
        Application.Idle += idle;
        try { CadHost.Host.Run(new[] { Path.Combine(Bin, "AcCui.dll"), Path.Combine(Bin, "AcCustomize.dll") }, new StringReader("SETVAR\nMENUNAME\n" + Path.Combine(dir, "quadator") + "\n" + command + "\n"), new StringWriter()); }
        finally { Application.Idle -= idle; }
    }

    /// <summary>The control a user reaches at a point of the window (screen coordinates).</summary>
    static Control At(Control window, Point screen)
    {
        Control c = window;
        for (Control k; (k = c.GetChildAtPoint(c.PointToClient(screen), GetChildAtPointSkip.Invisible)) != null; c = k) { }
        return c;
    }

    static void Click(Control window, Point screen)
    {
        Control c = At(window, screen);
        Point p = c.PointToClient(screen);
        foreach (int msg in new[] { 0x201, 0x202 })
            WndProc.Invoke(c, new object[] { Message.Create(c.Handle, msg, (IntPtr)(msg == 0x201 ? 1 : 0), (IntPtr)((p.Y << 16) | (p.X & 0xFFFF))) });
    }

    static IEnumerable<Control> All(Control c) { return c.Controls.Cast<Control>().SelectMany(k => new[] { k }.Concat(All(k))); }

    /// <summary>A tree's nodes, each expanded as it is reached (a collection fills its children then).</summary>
    static IEnumerable<TreeNode> Nodes(TreeNodeCollection nodes) { return nodes.Cast<TreeNode>().SelectMany(n => { n.Expand(); return new[] { n }.Concat(Nodes(n.Nodes)); }); }

    [Fact]
    public void TheTransferTabsOpenButtonOpensAFileWhoseTreeShows()
    {
        string source = Path.Combine(dir, "dimtools.cuix");
        File.Copy(Path.Combine(Bin, "..", "samples", "dimtools.cuix"), source);
        TransferTreeView right = null;
        Control reached = null;
        Run("cuiimport", f =>
        {
            MainForm form = f as MainForm;
            if (form == null)
            {
                // The Open button's file dialog takes the file's name.
                ComboBox fileName = All(f).OfType<ComboBox>().FirstOrDefault(c => c.GetType() == typeof(ComboBox) && !c.Text.Contains("(*."));
                Button open = All(f).OfType<Button>().FirstOrDefault(b => b.Text == "Open");
                if (fileName != null && open != null)
                {
                    fileName.Text = source;
                    open.PerformClick();
                }
                return;
            }
            if (right != null)
                return;
            right = form.getRightTransferTreeView;
            ToolBar toolbar = right.Controls.OfType<ToolBar>().Single();
            Rectangle button = toolbar.Buttons[1].Rectangle;
            Click(form, toolbar.PointToScreen(new Point(button.X + button.Width / 2, button.Y + button.Height / 2)));
            Application.DoEvents();
            // The opened file's toolbar shows in the right-hand tree, where nothing covers it.
            TreeView tree = right.TreeViewControl.TreeView;
            TreeNode dimension = Nodes(tree.Nodes).FirstOrDefault(n => n.Tag is Toolbar && ((Toolbar)n.Tag).Name == "Dimension");
            if (dimension != null)
            {
                tree.TopNode = dimension;
                reached = At(form, tree.PointToScreen(new Point(dimension.Bounds.X + 2, dimension.Bounds.Y + dimension.Bounds.Height / 2)));
            }
            form.BeginInvoke((Action)form.Close);
        });
        Assert.Equal(Path.GetFullPath(source), Path.GetFullPath(right.Document.Filename ?? ""));
        Assert.Same(right.TreeViewControl.TreeView, reached);
    }

    /// <summary>A shortcut key's properties, as selecting it in the tree shows them, hold its command and its keys
    /// (their names and the keys' modifiers are the plug-in's strings); the command changed in the grid is saved.</summary>
    [Fact]
    public void AShortcutKeysCommandIsChangedInThePropertyGrid()
    {
        CustomizationSection main = new CustomizationSection(MainFile);
        new MenuAccelerator(main.MenuGroup.MacroGroups[0].MenuMacros[0], "CTRL+ALT+T", main.MenuGroup);
        Assert.True(main.Save());
        string keys = null;
        // The model reads the plug-in's strings from the satellite beside AcCustomize.dll, which it finds in the
        // program's folder by a path the runner's base folder (no trailing separator) does not give: they are
        // handed to it as that lookup does.
        Assembly model = typeof(CustomizationSection).Assembly;
        FieldInfo strings = model.GetType("Autodesk.AutoCAD.Customization.LocalAPIResources").GetField("rm_", BindingFlags.NonPublic | BindingFlags.Static);
        strings.SetValue(null, Activator.CreateInstance(model.GetType("Autodesk.AutoCAD.Customization.MyResourceManager"), "Autodesk.AutoCAD.Customization.LocalResources", typeof(MainForm).Assembly));
        bool done = false;
        try
        {
            Run("cui", f =>
            {
                MainForm form = f as MainForm;
                if (form == null || done)
                    return;
                done = true;
                TreeNode node = Nodes(form.TreeViewControl.TreeView.Nodes).First(n => n.Tag is MenuAccelerator);
                form.CustPagePropertyControl.SetProperties((MenuAccelerator)node.Tag, (CUITreeNode)node);
                object selected = form.CustPagePropertyControl.PropertyGrid.SelectedObject;
                PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(selected);
                keys = (string)properties["PROP_Name_Shortcut_keys"].GetValue(selected);
                properties["PROP_Name_Macro"].SetValue(selected, "^C^C_textedit");
                ((Button)form.AcceptButton).PerformClick();
            });
        }
        finally
        {
            strings.SetValue(null, null);
        }
        Assert.Equal("JT_Key_Ctrl_Alt+T", keys);
        Assert.Equal("^C^C_textedit", new CustomizationSection(MainFile).MenuGroup.Accelerators[0].MenuMacroReference.macro.Command);
    }
}
