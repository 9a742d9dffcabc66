using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Autodesk.AutoCAD.Customization;
using CadHost;
using Xunit;

// The editor as a user works it: the Transfer tab's buttons clicked where they show, and a shortcut
// key's command and keys in the property grid, with the plug-in's strings read as the program reads them.
public class TransferTests : IDisposable
{
    static readonly string Bin = Path.GetDirectoryName(typeof(TransferTests).Assembly.Location);
    readonly string dir = Path.Combine(Path.GetTempPath(), "cuixfer-" + Guid.NewGuid().ToString("N"));
    static readonly MethodInfo WndProc = typeof(Control).GetMethod("WndProc", BindingFlags.NonPublic | BindingFlags.Instance);

    public TransferTests()
    {
        Directory.CreateDirectory(dir);
        File.Copy(Path.Combine(Bin, "support", "quadator.cuix"), MainFile);
    }

    public void Dispose() { Directory.Delete(dir, true); }

    string MainFile { get { return Path.Combine(dir, "quadator.cuix"); } }

    /// <summary>Runs the command on the copy of the main file; each form on screen goes to the handler.</summary>
    void Run(string command, Action<Form> onForm)
    {
        EventHandler idle = (s, e) =>
        {
            foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Visible).ToList())
                onForm(f);
        };
        Application.Idle += idle;
        try
        {
            string script = "SETVAR\nMENUNAME\n" + Path.Combine(dir, "quadator") + "\n" + command + "\n";
            Host.Run(new[] { Path.Combine(Bin, "AcCui.dll"), Path.Combine(Bin, "AcCustomize.dll") }, new StringReader(script), new StringWriter());
        }
        finally
        {
            Application.Idle -= idle;
        }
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

    static TreeNode Find(TreeNodeCollection nodes, Func<TreeNode, bool> match)
    {
        foreach (TreeNode node in nodes)
        {
            node.Expand();
            TreeNode found = match(node) ? node : Find(node.Nodes, match);
            if (found != null)
                return found;
        }
        return null;
    }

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
                ComboBox fileName = Find(f).OfType<ComboBox>().FirstOrDefault(c => c.GetType() == typeof(ComboBox) && !c.Text.Contains("(*."));
                Button open = Find(f).OfType<Button>().FirstOrDefault(b => b.Text == "Open");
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
            TreeNode dimension = Find(tree.Nodes, n => n.Tag is Toolbar && ((Toolbar)n.Tag).Name == "Dimension");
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

    static System.Collections.Generic.IEnumerable<Control> Find(Control c)
    {
        foreach (Control child in c.Controls)
        {
            yield return child;
            foreach (Control d in Find(child))
                yield return d;
        }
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
                TreeNode node = Find(form.TreeViewControl.TreeView.Nodes, n => n.Tag is MenuAccelerator);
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
