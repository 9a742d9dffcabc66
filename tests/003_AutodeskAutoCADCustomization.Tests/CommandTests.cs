using System;
using System.Collections;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Autodesk.AutoCAD.Customization;
using CadHost;
using Xunit;

// The customization commands run through CadHost's loading and dispatch, with the model (AcCui)
// and the editor (AcCustomize) as the program loads them. Each dialog is answered in-process by a
// handler that runs while the command's dialog is up, as a user would answer it.
public class CommandTests : IDisposable
{
    static readonly string Bin = Path.GetDirectoryName(typeof(CommandTests).Assembly.Location);
    // A user's folder, with a dot and capitals: the files are opened by the names they have.
    readonly string dir = Path.Combine(Path.GetTempPath(), "Cui.Cmd-" + Guid.NewGuid().ToString("N"));

    public CommandTests()
    {
        Directory.CreateDirectory(dir);
        // The main customization file the program starts with, copied so the tests can change it.
        File.Copy(Path.Combine(Bin, "support", "quadator.cuix"), Path.Combine(dir, "quadator.cuix"));
    }

    public void Dispose() { Directory.Delete(dir, true); }

    string MainFile { get { return Path.Combine(dir, "quadator.cuix"); } }

    /// <summary>Runs the input with MENUNAME on the copy of the main file and FILEDIA 0; each open form goes to the handler.</summary>
    string Run(string input, Action<Form> onForm = null)
    {
        EventHandler idle = (s, e) =>
        {
            // A form is answered once it and its controls are on screen.
            foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Visible && All(f).OfType<Button>().Any(b => b.Visible)).ToList())
                if (onForm != null)
                    onForm(f);
        };
        Application.Idle += idle;
        try
        {
            var output = new StringWriter();
            string script = "SETVAR\nMENUNAME\n" + Path.Combine(dir, "quadator") + "\nSETVAR\nFILEDIA\n0\n" + input;
            Host.Run(new[] { Path.Combine(Bin, "AcCui.dll"), Path.Combine(Bin, "AcCustomize.dll") }, new StringReader(script), output);
            return output.ToString();
        }
        finally
        {
            Application.Idle -= idle;
        }
    }

    static TreeNode Child(TreeNode parent, Func<TreeNode, bool> match)
    {
        parent.Expand();
        return parent.Nodes.Cast<TreeNode>().First(match);
    }

    /// <summary>A collection's node: at the top of a transfer tree, under the file's node in the customize tree.</summary>
    static TreeNode Collection(TreeView tree, Type collectionType)
    {
        return tree.Nodes.Cast<TreeNode>().FirstOrDefault(n => collectionType.IsInstanceOfType(n.Tag))
            ?? Child(tree.Nodes[0], n => collectionType.IsInstanceOfType(n.Tag));
    }

    static void Click(Form form, string buttonText)
    {
        All(form).OfType<Button>().First(b => b.Text == buttonText).PerformClick();
    }

    static System.Collections.Generic.IEnumerable<Control> All(Control c)
    {
        foreach (Control child in c.Controls)
        {
            yield return child;
            foreach (Control d in All(child))
                yield return d;
        }
    }

    [Fact]
    public void CuiEditsTheMainFileAndOkSavesTheEdit()
    {
        bool done = false;
        Run("cui\n", f =>
        {
            MainForm form = f as MainForm;
            if (form == null || done)
                return;
            done = true;
            MultiSelectTreeview tree = form.TreeViewControl.TreeView;
            Assert.Equal("QUADATOR", tree.Nodes[0].Text);
            TreeNode draw = Child(Collection(tree, typeof(ToolbarCollection)), n => n.Tag is Toolbar && ((Toolbar)n.Tag).Name == "Draw");
            // Selecting the toolbar shows its properties; its name is changed in the grid.
            tree.SelectedNode = draw;
            form.CustPagePropertyControl.SetProperties((Toolbar)draw.Tag, (CUITreeNode)draw);
            PropertyGrid grid = form.CustPagePropertyControl.PropertyGrid;
            PropertyDescriptor name = TypeDescriptor.GetProperties(grid.SelectedObject).Cast<PropertyDescriptor>().First(p => p.Name == "PROP_Name_Name");
            name.SetValue(grid.SelectedObject, "Drawing");
            // A command made a shortcut key: Ctrl+C on its row in the list, Ctrl+V on the tree's Shortcut Keys (none yet).
            CommandListView list = form.CommandListControl.ListView;
            list.ScrollToSingleUid(form.CommandListControl.Entries.Cast<CommandListEntry>().Single(e => e.CommandName == "Line").UidPair);
            list.Focus();
            TransferTests.CtrlKey(list, Keys.C);
            tree.SelectNodes(new ArrayList { Find(tree.Nodes, n => ((CUITreeNode)n).NodeType == NodeTypes.ShortcutKeys) });
            tree.Focus();
            TransferTests.CtrlKey(tree, Keys.V);
            ((Button)form.AcceptButton).PerformClick();
        });
        Assert.True(done);
        CustomizationSection saved = new CustomizationSection(MainFile);
        Assert.Equal("Drawing", saved.MenuGroup.Toolbars.Cast<Toolbar>().Single(t => t.ElementID == "ID_TbDraw").Name);
        Assert.Equal("^C^C_line", saved.getMenuMacro(saved.MenuGroup.Accelerators.Cast<MenuAccelerator>().Single().MacroID).macro.Command);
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
    public void CuiChangesAShortcutKeyInItsKeysDialogAndOkSavesIt()
    {
        CustomizationSection main = new CustomizationSection(MainFile);
        new MenuAccelerator(main.MenuGroup.MacroGroups[0].MenuMacros[0], "CTRL+L", main.MenuGroup);
        new TemporaryOverride(main.MenuGroup, main.MenuGroup.MacroGroups[0].MenuMacros[1]) { Name = "Ortho" };
        Assert.True(main.Save());
        bool done = false, forOverride = false;
        Run("cui\n", f =>
        {
            KeysDialog keys = f as KeysDialog;
            if (keys != null)
            {
                // Ctrl+Page Down pressed in the key box (F8 in the temporary override's): it shows the combination by the keyboard's key names.
                KeyTextBox box = All(keys).OfType<KeyTextBox>().Single();
                typeof(KeyTextBox).GetMethod("OnPreviewKeyDown", BindingFlags.NonPublic | BindingFlags.Instance)
                    .Invoke(box, new object[] { new PreviewKeyDownEventArgs(forOverride ? Keys.F8 : Keys.Next | Keys.Control) });
                Assert.Equal(forOverride ? "F8" : "JT_Key_Ctrl+PAGE DOWN", box.Text);
                TransferTests.AssertLaidOut(keys);
                ((Button)keys.AcceptButton).PerformClick();
                return;
            }
            MainForm form = f as MainForm;
            if (form == null || done)
                return;
            done = true;
            // The Keyboard Shortcuts node shown first: its pane lists the keys it is told of.
            TreeNode shortcuts = Find(form.TreeViewControl.TreeView.Nodes, n => ((CUITreeNode)n).NodeType == NodeTypes.KeyboardShortCuts);
            form.TreeViewControl.TreeView.SelectNodes(new ArrayList { shortcuts });
            TreeNode node = Find(form.TreeViewControl.TreeView.Nodes, n => n.Tag is MenuAccelerator);
            form.CustPagePropertyControl.SetProperties((MenuAccelerator)node.Tag, (CUITreeNode)node);
            // The grid's editor of the Keys property, as its button opens it.
            PropertyGrid grid = form.CustPagePropertyControl.PropertyGrid;
            PropertyDescriptor keysProperty = TypeDescriptor.GetProperties(grid.SelectedObject).Cast<PropertyDescriptor>().First(p => p.Name == "PROP_Name_Shortcut_keys");
            var editor = (System.Drawing.Design.UITypeEditor)keysProperty.GetEditor(typeof(System.Drawing.Design.UITypeEditor));
            keysProperty.SetValue(grid.SelectedObject, editor.EditValue(null, null, keysProperty.GetValue(grid.SelectedObject)));
            // The temporary override's Keys property chosen in the grid, its button clicked.
            node = Find(form.TreeViewControl.TreeView.Nodes, n => n.Tag is TemporaryOverride);
            form.CustPagePropertyControl.SetProperties((TemporaryOverride)node.Tag, (CUITreeNode)node);
            GridItem root = grid.SelectedGridItem;
            while (root.Parent != null)
                root = root.Parent;
            root.GridItems.Cast<GridItem>().SelectMany(c => c.GridItems.Cast<GridItem>()).Single(i => i.Label == "PROP_Name_Shortcut_keys").Select();
            forOverride = true;
            All(grid).OfType<Button>().Single(b => b.Visible).PerformClick();
            ((Button)form.AcceptButton).PerformClick();
        });
        Assert.True(done);
        CustomizationSection saved = new CustomizationSection(MainFile);
        Assert.Equal("JT_Key_Ctrl+PAGE DOWN", saved.MenuGroup.Accelerators[0].AcceleratorShortcutKey);
        Assert.Equal("F8", saved.MenuGroup.TemporaryOverrides[0].OverrideShortcutKey);
    }

    [Fact]
    public void QuickCuiOpensTheDialogWithTheCommandsAndPropertiesOnly()
    {
        bool treeShown = true;
        int commands = -1;
        Run("quickcui\n", f =>
        {
            MainForm form = f as MainForm;
            if (form == null || commands >= 0)
                return;
            treeShown = form.TheCustomizeTreeView.Visible;
            commands = form.CommandListControl.ListView.Items.Count;
            form.BeginInvoke((Action)form.Close);
        });
        Assert.False(treeShown);
        Assert.Equal(3, commands);
    }

    [Fact]
    public void CuiExportCopiesAToolbarToANewFile()
    {
        string target = Path.Combine(dir, "exported.cuix");
        bool done = false;
        Run("cuiexport\n" + target + "\n", f =>
        {
            MainForm form = f as MainForm;
            if (form == null || done)
                return;
            done = true;
            Assert.Equal(MainForm.TabPageIndex.TransferTab, form.SelectedTab);
            TransferTreeView left = form.getLeftTransferTreeView, right = form.getRightTransferTreeView;
            TreeNode draw = Child(Collection(left.TreeViewControl.TreeView, typeof(ToolbarCollection)), n => n.Tag is Toolbar);
            TreeNode toolbars = Collection(right.TreeViewControl.TreeView, typeof(ToolbarCollection));
            // Dropping the toolbar on the right-hand file's toolbars (the tree's paste of a dragged node).
            typeof(MultiSelectTreeview).GetMethod("pasteTreeNode", BindingFlags.NonPublic | BindingFlags.Instance, null, new[] { typeof(ArrayList), typeof(CUITreeNode) }, null)
                .Invoke(right.TreeViewControl.TreeView, new object[] { new ArrayList { draw }, toolbars });
            // Saving the new file asks for its name on the command line (FILEDIA 0): the next input line.
            Assert.True(MainForm.SaveDocument(right.Document, false));
            form.DialogResult = DialogResult.Cancel;
        });
        Assert.True(done);
        CustomizationSection exported = new CustomizationSection(target);
        Toolbar copy = exported.MenuGroup.Toolbars.Cast<Toolbar>().Single(t => t.Name == "Draw");
        Assert.Equal(new[] { "^C^C_line", "^C^C_circle" }, copy.ToolbarItems.Cast<ToolbarButton>().Select(b => b.MenuMacroReference.macro.Command));
    }

    [Fact]
    public void CuiImportCopiesAToolbarOfAnotherFileIntoTheMainFile()
    {
        string source = Path.Combine(Bin, "..", "samples", "dimtools.cuix");
        bool done = false;
        Run("cuiimport\n", f =>
        {
            // The file dialog of the right-hand tree's Open takes the file to import from.
            if (f.Text != "DLG_CustomizeUserInterface" && f.Text != "")
            {
                ComboBox fileName = All(f).OfType<ComboBox>().FirstOrDefault(c => c.GetType() == typeof(ComboBox) && !c.Text.Contains("(*."));
                if (fileName != null)
                {
                    fileName.Text = Path.GetFullPath(source);
                    Click(f, "Open");
                }
                return;
            }
            MainForm form = f as MainForm;
            if (form == null || done)
                return;
            done = true;
            TransferTreeView left = form.getLeftTransferTreeView, right = form.getRightTransferTreeView;
            typeof(TransferTreeView).GetMethod("OnOpen", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(right, null);
            Application.DoEvents();
            TreeNode dimension = Child(Collection(right.TreeViewControl.TreeView, typeof(ToolbarCollection)), n => n.Tag is Toolbar);
            TreeNode toolbars = Collection(left.TreeViewControl.TreeView, typeof(ToolbarCollection));
            typeof(MultiSelectTreeview).GetMethod("pasteTreeNode", BindingFlags.NonPublic | BindingFlags.Instance, null, new[] { typeof(ArrayList), typeof(CUITreeNode) }, null)
                .Invoke(left.TreeViewControl.TreeView, new object[] { new ArrayList { dimension }, toolbars });
            ((Button)form.AcceptButton).PerformClick();
        });
        Assert.True(done);
        Toolbar copy = new CustomizationSection(MainFile).MenuGroup.Toolbars.Cast<Toolbar>().Single(t => t.Name == "Dimension");
        Assert.Equal(new[] { "^C^C_dimlinear", "^C^C_dimaligned" }, copy.ToolbarItems.Cast<ToolbarButton>().Select(b => b.MenuMacroReference.macro.Command));
    }

    [Fact]
    public void CuiLoadsThePartialFilesOfTheMainFile()
    {
        string partial = Path.Combine(dir, "Ann", "DimTools.cuix");
        Directory.CreateDirectory(Path.GetDirectoryName(partial));
        File.Copy(Path.Combine(Bin, "..", "samples", "dimtools.cuix"), partial);
        CustomizationSection main = new CustomizationSection(MainFile);
        Assert.True(main.AddPartialMenu(partial));
        Assert.True(main.Save());
        TreeNode dimension = null;
        Run("cui\n", f =>
        {
            MainForm form = f as MainForm;
            if (form == null || dimension != null)
                return;
            // The partial file's toolbar shows in the tree under the main file.
            dimension = Find(form.TreeViewControl.TreeView.Nodes, n => n.Tag is Toolbar && ((Toolbar)n.Tag).Name == "Dimension");
            form.BeginInvoke((Action)form.Close);
        });
        Assert.NotNull(dimension);
    }

    [Fact]
    public void CuiRestoresTheMainFileFromItsBackup()
    {
        // A save with a backup keeps the file as it was beside it.
        CustomizationSection main = new CustomizationSection(MainFile);
        main.MenuGroup.Toolbars.Cast<Toolbar>().Single(t => t.ElementID == "ID_TbDraw").Name = "Drawing";
        Assert.True(main.Save(true));
        bool? offered = null;
        // The restore's task dialog is answered Yes (1001) on the command line.
        Run("cui\n1001\n", f =>
        {
            MainForm form = f as MainForm;
            if (form == null || offered != null)
                return;
            // The main file's context menu offers Restore while its backup is there.
            TreeNode file = form.TreeViewControl.TreeView.Nodes[0];
            ContextMenu menu = new ContextMenu();
            file.GetType().GetMethod("addContextMenuItems", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(file, new object[] { menu });
            MenuItem restore = menu.MenuItems.Cast<MenuItem>().Single(m => m.Text.StartsWith("CM_RestoreBakCUIFile"));
            offered = restore.Enabled;
            if (restore.Enabled)
                restore.PerformClick();
            ((Button)form.AcceptButton).PerformClick();
        });
        Assert.True(offered);
        Assert.Equal("Draw", new CustomizationSection(MainFile).MenuGroup.Toolbars.Cast<Toolbar>().Single(t => t.ElementID == "ID_TbDraw").Name);
    }

    [Fact]
    public void ImageManagerImportsAnImageIntoTheMainFile()
    {
        string image = Path.Combine(dir, "Ann.bmp");
        using (var bitmap = new System.Drawing.Bitmap(16, 16))
            bitmap.Save(image, System.Drawing.Imaging.ImageFormat.Bmp);
        bool done = false, imported = false;
        Run("cui\n", f =>
        {
            if (f.Text == "IM_DLG_ImortImage_Title")
            {
                All(f).OfType<ComboBox>().First(c => !c.Text.Contains("(*.")).Text = image;
                Click(f, "Open");
                return;
            }
            if (f.GetType().Name == "ImageManager" && !imported)
            {
                // Import (its file dialog takes the picture), then OK.
                imported = true;
                Click(f, "IM_Import");
                Click(f, "IM_OK");
                return;
            }
            MainForm form = f as MainForm;
            if (form == null || done)
                return;
            done = true;
            // The main file chosen in the tree's drop-down, then the toolbar's Image Manager button.
            MainForm.SelectMRU(form.TheCustomizeTreeView.TheFileNavList, MainFile);
            typeof(CustomizeTreeView).GetMethod("OnManageImages", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form.TheCustomizeTreeView, null);
            ((Button)form.AcceptButton).PerformClick();
        });
        Assert.True(imported);
        using (MenuPackage package = new MenuPackage())
        {
            package.OpenPackageForRead(MainFile);
            Assert.True(package.HasPart("Ann.bmp"));
        }
    }

    [Fact]
    public void ImagesAddedAfterAnImageStripAreFoundAndRemovedByTheirIds()
    {
        // An image, a strip of two tiles as the program hands over for its old menus, another image.
        System.Drawing.Bitmap a = new System.Drawing.Bitmap(16, 16), b = new System.Drawing.Bitmap(16, 16);
        BitmapCache.Clear();
        BitmapCache.AddImage(a, "RCDATA_16_A");
        BitmapCache.AddImageStrip(new System.Drawing.Bitmap(32, 16));
        BitmapCache.AddImage(b, "RCDATA_16_B");
        Assert.Same(b, BitmapCache.GetImage("RCDATA_16_B", true, true));
        BitmapCache.RemoveImage("RCDATA_16_A");
        Assert.Same(b, BitmapCache.GetImage("RCDATA_16_B", true, true));
        BitmapCache.RemoveImage("RCDATA_16_B");
        BitmapCache.Clear();
    }

    [Fact]
    public void CuixListListsThePartsOfAPackage()
    {
        string output = Run("cuixlist\n", f =>
        {
            if (f.Text != "Select Menu Package to List")
                return;
            ComboBox fileName = All(f).OfType<ComboBox>().First(c => !c.Text.Contains("(*."));
            fileName.Text = MainFile;
            Click(f, "Open");
        });
        Assert.Contains("All parts in this package file:", output);
        Assert.Contains("/Header.cui", output);
        Assert.Contains("/ToolbarRoot.cui", output);
        Assert.Contains("Images only, in this package file:", output);
    }

    [Fact]
    public void InitialSetupWithoutTheSetupToolSaysItIsNotInstalled()
    {
        Assert.Contains("INITIALSETUP_CommandNotIntalled", Run("INITIALSETUP\n"));
    }

    /// <summary>A ribbon panel's sub-panel holds one row; that row copied (Ctrl+C) and pasted (Ctrl+V) on the
    /// sub-panel gives it a second row, which OK saves.</summary>
    [Fact]
    public void CuiPastesACopiedRowOnARibbonSubPanelAndOkSavesIt()
    {
        CustomizationSection main = new CustomizationSection(MainFile);
        RibbonPanelSource panel = new RibbonPanelSource(main.MenuGroup.RibbonRoot) { Name = "Rows", Text = "Rows" };
        main.MenuGroup.RibbonRoot.RibbonPanelSources.Add(panel);
        RibbonRow top = new RibbonRow(panel);
        panel.Items.Add(top);
        RibbonRowPanel sub = new RibbonRowPanel(top);
        top.Items.Add(sub);
        RibbonRow row = new RibbonRow(sub);
        sub.Items.Add(row);
        RibbonCommandButton button = new RibbonCommandButton(row);
        button.CopyFrom(main.MenuGroup.MacroGroups[0].MenuMacros[0].macro);
        row.Items.Add(button);
        Assert.True(main.Save());
        bool done = false;
        Run("cui\n", f =>
        {
            MainForm form = f as MainForm;
            if (form == null || done)
                return;
            done = true;
            MultiSelectTreeview tree = form.TreeViewControl.TreeView;
            TreeNode subNode = Find(tree.Nodes, n => n.Tag is RibbonRowPanel);
            tree.SelectNodes(new ArrayList { Child(subNode, n => n.Tag is RibbonRow) });
            tree.Focus();
            TransferTests.CtrlKey(tree, Keys.C);
            tree.SelectNodes(new ArrayList { subNode });
            TransferTests.CtrlKey(tree, Keys.V);
            ((Button)form.AcceptButton).PerformClick();
        });
        Assert.True(done);
        RibbonPanelSource saved = new CustomizationSection(MainFile).MenuGroup.RibbonRoot.RibbonPanelSources.Cast<RibbonPanelSource>().Single(p => p.Name == "Rows");
        Assert.Equal(2, ((RibbonRowPanel)((RibbonRow)saved.Items[0]).Items[0]).Items.Count);
    }

    /// <summary>Find, pressed twice in the search dialog opened from the command list for a text the Line
    /// command's macro holds twice, shows the second hit in that macro.</summary>
    [Fact]
    public void CuiFindShowsEachHitInACommandsMacro()
    {
        CustomizationSection main = new CustomizationSection(MainFile);
        main.MenuGroup.MacroGroups[0].MenuMacros.Cast<MenuMacro>().Single(m => m.macro.Name == "Line").macro.Command = "^C^C_line;_line";
        Assert.True(main.Save());
        var shown = new System.Collections.Generic.List<string>();
        bool opened = false;
        Run("cui\n", f =>
        {
            MainForm form = f as MainForm;
            if (form != null && !opened)
            {
                opened = true;
                form.CommandListControl.ListView.ScrollToSingleUid(form.CommandListControl.Entries.Cast<CommandListEntry>().First(e => e.CommandName == "Line").UidPair);
                typeof(CommandListView).GetMethod("contextMenuFind", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form.CommandListControl.ListView, new object[] { null, EventArgs.Empty });
            }
            else if (f is FindReplace && shown.Count == 0)
            {
                TabPage page = All(f).OfType<TabControl>().Single().SelectedTab;
                All(page).OfType<ComboBox>().OrderBy(c => c.Top).First().Text = "_line";
                Label result = All(page).OfType<Label>().Single(l => l.Name.StartsWith("labelResult"));
                for (int i = 0; i < 2; i++)
                {
                    All(page).OfType<Button>().Single(b => b.Text == "Find").PerformClick();
                    shown.Add(result.Text);
                }
                All(page).OfType<Button>().Single(b => b.Text == "Close").PerformClick();
            }
            else if (form != null && shown.Count > 0 && FindReplace.Instance == null)
                form.BeginInvoke((Action)form.Close);
        });
        // The macro's two hits (at 4 and 10), one after the other, of the 3 (the command's id holds the third).
        Assert.Equal(new[] { "DLG_Find_Search_string_found DLG_Find_command 'Line' PROP_Name_Macro 4 1 3",
            "DLG_Find_Search_string_found DLG_Find_command 'Line' PROP_Name_Macro 10 2 3" }, shown);
    }

    /// <summary>Both buttons of a toolbar selected, copied (Ctrl+C) and pasted (Ctrl+V) on the toolbar: OK
    /// saves it with both copied.</summary>
    [Fact]
    public void CuiCopiesAndPastesTwoSelectedToolbarButtons()
    {
        bool done = false;
        Run("cui\n", f =>
        {
            MainForm form = f as MainForm;
            if (form == null || done)
                return;
            done = true;
            MultiSelectTreeview tree = form.TreeViewControl.TreeView;
            TreeNode draw = Child(Collection(tree, typeof(ToolbarCollection)), n => n.Tag is Toolbar);
            draw.Expand();
            tree.SelectNodes(new ArrayList(draw.Nodes));
            tree.Focus();
            TransferTests.CtrlKey(tree, Keys.C);
            tree.SelectNodes(new ArrayList { draw });
            TransferTests.CtrlKey(tree, Keys.V);
            ((Button)form.AcceptButton).PerformClick();
        });
        Assert.True(done);
        Toolbar saved = new CustomizationSection(MainFile).MenuGroup.Toolbars.Cast<Toolbar>().Single(t => t.ElementID == "ID_TbDraw");
        Assert.Equal(new[] { "^C^C_circle", "^C^C_circle", "^C^C_line", "^C^C_line" }, saved.ToolbarItems.Cast<ToolbarButton>().Select(b => b.MenuMacroReference.macro.Command).OrderBy(c => c));
    }
}
