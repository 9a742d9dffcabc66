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
    static readonly Type XplatUI = typeof(Control).Assembly.GetType("System.Windows.Forms.XplatUI");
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

    /// <summary>The model reads the plug-in's strings from the satellite beside AcCustomize.dll, which it finds in the
    /// program's folder by a path the runner's base folder (no trailing separator) does not give: they are
    /// handed to it as that lookup does while the action runs (the modifiers' names the keyboard's classifier
    /// keeps read from them again).</summary>
    static void WithPluginStrings(Action action)
    {
        Assembly model = typeof(CustomizationSection).Assembly;
        FieldInfo strings = model.GetType("Autodesk.AutoCAD.Customization.LocalAPIResources").GetField("rm_", BindingFlags.NonPublic | BindingFlags.Static);
        Action forget = () => { foreach (string name in new[] { "m_kAlt", "m_kCtrl", "m_kShift" }) typeof(KeyClassifier).GetField(name, BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, null); };
        strings.SetValue(null, Activator.CreateInstance(model.GetType("Autodesk.AutoCAD.Customization.MyResourceManager"), "Autodesk.AutoCAD.Customization.LocalResources", typeof(MainForm).Assembly));
        forget();
        try { action(); }
        finally { strings.SetValue(null, null); forget(); }
    }

    /// <summary>The main file's first command given a shortcut key.</summary>
    CustomizationSection AddShortcut(string keys)
    {
        CustomizationSection main = new CustomizationSection(MainFile);
        new MenuAccelerator(main.MenuGroup.MacroGroups[0].MenuMacros[0], keys, main.MenuGroup);
        Assert.True(main.Save());
        return main;
    }

    static int MacroCount(CustomizationSection cs) { return cs.MenuGroup.MacroGroups.Cast<MacroGroup>().Sum(g => g.MenuMacros.Count); }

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
        Send(c, 0x201, 1, screen);
        Send(c, 0x202, 0, screen);
    }

    static void Send(Control c, int msg, int wParam, Point screen)
    {
        Point p = c.PointToClient(screen);
        WndProc.Invoke(c, new object[] { Message.Create(c.Handle, msg, (IntPtr)wParam, (IntPtr)((p.Y << 16) | (p.X & 0xFFFF))) });
    }

    /// <summary>A key pressed (WM_KEYDOWN) or released (WM_KEYUP) as Mono's own input (SendKeys) gives it: an X key event in the
    /// window's queue, read by Mono's keyboard (so Control.ModifierKeys holds Ctrl and Shift while they are down).</summary>
    internal static void Key(Control c, int msg, Keys key)
    {
        Assembly forms = typeof(Control).Assembly;
        Type msgType = forms.GetType("System.Windows.Forms.MSG");
        object input = Activator.CreateInstance(msgType);
        msgType.GetField("message", BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).SetValue(input, Enum.ToObject(forms.GetType("System.Windows.Forms.Msg"), msg));
        msgType.GetField("wParam", BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).SetValue(input, (IntPtr)(int)key);
        var queue = new System.Collections.Queue();
        queue.Enqueue(input);
        XplatUI.GetMethod("SendInput", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, new object[] { c.Handle, queue });
        Application.DoEvents();
    }

    /// <summary>Ctrl (or another modifier) held while the action runs.</summary>
    internal static void With(Control c, Keys modifier, Action action)
    {
        Key(c, 0x100, modifier);
        action();
        Key(c, 0x101, modifier);
    }

    /// <summary>Ctrl held while the key is pressed.</summary>
    internal static void CtrlKey(Control c, Keys key) { With(c, Keys.ControlKey, () => { Key(c, 0x100, key); Key(c, 0x101, key); }); }

    /// <summary>A key pressed on the focused control as the message loop hands it on: first to the control's and the
    /// dialog's keys (the default button's Return), then, if none took it, to the control.</summary>
    static void Press(Control c, Keys key)
    {
        foreach (int msg in new[] { 0x100, 0x101 })
        {
            Message m = Message.Create(c.Handle, msg, (IntPtr)(int)key, IntPtr.Zero);
            if (c.PreProcessControlMessage(ref m) != PreProcessControlState.MessageProcessed)
                WndProc.Invoke(c, new object[] { m });
            Application.DoEvents();
        }
    }

    static IEnumerable<Control> All(Control c) { return c.Controls.Cast<Control>().SelectMany(k => new[] { k }.Concat(All(k))); }

    static Point Center(Control c, Rectangle r) { return c.PointToScreen(new Point(r.X + r.Width / 2, r.Y + r.Height / 2)); }

    /// <summary>A pane or dialog as the user sees it: each visible control inside its container's client area,
    /// no two visible siblings over each other, buttons and labels with text, labels tall enough for it
    /// (a group box's controls as well) but those whose text the code sets, named after the container.</summary>
    internal static void AssertLaidOut(Control container, params string[] textBySetCode)
    {
        List<Control> shown = container.Controls.Cast<Control>().Where(c => c.Visible).ToList();
        foreach (Control c in shown)
        {
            Assert.True(container.ClientRectangle.Contains(c.Bounds), c.Name + " " + c.Bounds + " is outside " + container.ClientRectangle);
            foreach (Control other in shown.Where(o => o != c))
                Assert.False(c.Bounds.IntersectsWith(other.Bounds), c.Name + " lies on " + other.Name);
            if ((c is ButtonBase || c is Label) && !textBySetCode.Contains(c.Name))
                Assert.False(string.IsNullOrEmpty(c.Text), c.Name + " has no text");
            Assert.True(!(c is Label) || c.Height >= 17, c.Name + " is too low for its text");
            if (c is GroupBox)
                AssertLaidOut(c);
        }
    }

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
        CustomizationSection main = AddShortcut("CTRL+ALT+T");
        string keys = null;
        bool done = false;
        WithPluginStrings(() => Run("cui", f =>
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
            }));
        Assert.Equal("Ctrl+Alt+T", keys);
        Assert.Equal("^C^C_textedit", new CustomizationSection(MainFile).MenuGroup.Accelerators[0].MenuMacroReference.macro.Command);
    }

    /// <summary>A shortcut list of four columns: the name fills the width the icon, keys and type leave; the type keeps its width.</summary>
    [Fact]
    public void AFourColumnShortcutListKeepsItsTypeColumn()
    {
        using (Form form = new Form { ClientSize = new Size(600, 200) })
        {
            ListViewResize list = new ListViewResize { View = View.Details, Dock = DockStyle.Fill };
            foreach (string heading in new[] { "", "Name", "Keys", "Type" })
                list.Columns.Add(heading, 50);
            list.Items.Add(new ListViewItem(new[] { "", "Open", "CTRL+O", "Temporary override" }));
            form.Controls.Add(list);
            form.Show();
            list.resizeShortcutColumns();
            Assert.True(list.Columns[3].Width > 50, list.Columns[3].Width.ToString());
            Assert.Equal(list.ClientSize.Width - 34 - list.Columns[2].Width - list.Columns[3].Width, list.Columns[1].Width);
        }
    }

    /// <summary>On a file with no shortcut keys (a temporary override on F8) the shortcut rows and their headings read
    /// whole. Line pasted on Shortcut Keys (Ctrl+C in the list, Ctrl+V on the node) is given Ctrl+Shift+Q in the keys
    /// dialog; Circle, dragged from the list onto Shortcut Keys in the opened tree (it scrolls; the node on its second
    /// lowest row, the pointer held there), becomes a shortcut key there, and given Ctrl+Shift+Q the dialog names Line and
    /// asks before taking it. The rows read their keys and types whole; Return in Circle's Keys cell ends its edit
    /// (Ctrl+Shift+W) and keeps the dialog; Return in the open Type list takes the entry and keeps the dialog, Return then
    /// presses OK, which saves the keys.</summary>
    [Fact]
    public void ACommandDroppedOnShortcutKeysIsGivenAKeyAnotherHoldsAndTheRowsReadApart()
    {
        CustomizationSection main = new CustomizationSection(MainFile);
        new TemporaryOverride(main.MenuGroup, main.MenuGroup.MacroGroups[0].MenuMacros[2]) { Name = "Ortho", OverrideShortcutKey = "F8" };
        Assert.True(main.Save());
        bool done = false, kept = false, cellKept = false;
        int asked = 0;
        List<string> assignedTo = new List<string>();
        string dropped = null;
        string[][] fresh = null, rows = null, overrides = null;
        WithPluginStrings(() => Run("cui", f =>
        {
            KeysDialog keysDialog = f as KeysDialog;
            if (keysDialog != null)
            {
                KeyTextBox box = All(keysDialog).OfType<KeyTextBox>().Single();
                box.Focus();
                With(box, Keys.ControlKey, () => With(box, Keys.ShiftKey, () => Press(box, Keys.Q)));
                assignedTo.Add(All(keysDialog).Single(c => c.Name == "labelAssignedTo").Text);
                Button ok = (Button)keysDialog.AcceptButton;
                Click(keysDialog, Center(ok, ok.ClientRectangle));
                return;
            }
            if (f.GetType().DeclaringType == typeof(MessageBox))
            {
                asked++;
                Button ok = All(f).OfType<Button>().Single(b => b.Text == "OK");
                Click(f, Center(ok, ok.ClientRectangle));
                return;
            }
            MainForm form = f as MainForm;
            if (form == null || done)
                return;
            done = true;
            MultiSelectTreeview tree = form.TreeViewControl.TreeView;
            // The Keyboard Shortcuts pane: its headings and each row's name, keys and type.
            TreeNode keyboard = Nodes(tree.Nodes).First(n => ((CUITreeNode)n).NodeType == NodeTypes.KeyboardShortCuts);
            tree.SelectNodes(new System.Collections.ArrayList { keyboard });
            ListView keysList = All(form.ShortcutsGroup).OfType<ListView>().Single();
            Func<string, int, string> whole = (text, c) => TextRenderer.MeasureText(text, keysList.Font, Size.Empty, TextFormatFlags.NoPadding).Width <= keysList.Columns[c].Width ? text : "cut: " + text;
            Func<string[][]> shown = () => new[] { keysList.Columns.Cast<ColumnHeader>().Select(c => c.Text).ToArray() }
                .Concat(keysList.Items.Cast<ListViewItem>().Select(i => i.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(c => c.Text).ToArray()))
                .Select(texts => new[] { 1, 2, 3 }.Select(c => whole(texts[c], c)).ToArray()).ToArray();
            fresh = shown();
            // Line pasted on Shortcut Keys and given its key in the keys dialog, which the Keys property's button opens.
            TreeNode shortcutKeys = Nodes(tree.Nodes).ToList().Single(n => ((CUITreeNode)n).NodeType == NodeTypes.ShortcutKeys);
            CommandListView list = form.CommandListControl.ListView;
            Action giveKey = () =>
            {
                object selected = form.CustPagePropertyControl.PropertyGrid.SelectedObject;
                PropertyDescriptor keysProperty = TypeDescriptor.GetProperties(selected)["PROP_Name_Shortcut_keys"];
                var editor = (System.Drawing.Design.UITypeEditor)keysProperty.GetEditor(typeof(System.Drawing.Design.UITypeEditor));
                keysProperty.SetValue(selected, editor.EditValue(null, null, keysProperty.GetValue(selected)));
            };
            list.ScrollToSingleUid(form.CommandListControl.Entries.Cast<CommandListEntry>().Single(e => e.CommandName == "Line").UidPair);
            list.Focus();
            CtrlKey(list, Keys.C);
            tree.SelectNodes(new System.Collections.ArrayList { shortcutKeys });
            tree.Focus();
            CtrlKey(tree, Keys.V);
            giveKey();
            // The tree opened (it scrolls), the dialog made taller until two thirds of a row show below the tree's last
            // whole one; Shortcut Keys on that last whole row.
            for (int i = 0; i < 40 && tree.ClientSize.Height % tree.ItemHeight < tree.ItemHeight * 2 / 3; i++)
            {
                form.Height++;
                Application.DoEvents();
            }
            TreeNode top = shortcutKeys;
            for (int i = tree.ClientSize.Height / tree.ItemHeight - 1; i > 0; i--)
                top = top.PrevVisibleNode;
            tree.TopNode = top;
            // Circle dragged from the list: the drag enters the tree, stays over Shortcut Keys a while and is let go.
            list.ScrollToSingleUid(form.CommandListControl.Entries.Cast<CommandListEntry>().Single(e => e.CommandName == "Circle").UidPair);
            DataObject data = new DataObject(form.CommandListControl.entriesForUids(list.SelectedUids));
            Point p = Cursor.Position = Center(tree, shortcutKeys.Bounds);
            foreach (string step in new[] { "OnDragEnter", "OnDragOver", "OnDragOver", "OnDragOver", "OnDragDrop" })
                typeof(Control).GetMethod(step, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(tree, new object[] { new DragEventArgs(data, 1, p.X, p.Y, DragDropEffects.Copy | DragDropEffects.Move, DragDropEffects.Move) });
            TreeNode key = shortcutKeys.Nodes.Cast<TreeNode>().LastOrDefault();
            dropped = key == null ? null : ((MenuAccelerator)key.Tag).MenuMacroReference.macro.Name;
            if (dropped == "Circle")
                giveKey();
            tree.SelectNodes(new System.Collections.ArrayList { keyboard });
            rows = shown();
            // Circle's Keys cell clicked, Ctrl+Shift+W pressed there, then Return (with the character the loop makes of a key
            // the cell's box takes).
            ListViewItem circleRow = keysList.Items.Cast<ListViewItem>().Single(i => i.SubItems[1].Text == "Circle");
            Click(form, Center(keysList, circleRow.SubItems[2].Bounds));
            KeyTextBox cell = keysList.Parent.Controls.OfType<KeyTextBox>().Single(b => b.Visible);
            With(cell, Keys.ControlKey, () => With(cell, Keys.ShiftKey, () => Press(cell, Keys.W)));
            Press(cell, Keys.Return);
            if (form.DialogResult == DialogResult.None)
                WndProc.Invoke(cell, new object[] { Message.Create(cell.Handle, 0x102, (IntPtr)'\r', IntPtr.Zero) });
            cellKept = form.Visible && form.DialogResult == DialogResult.None && !cell.Visible;
            // Temporary override chosen in the open Type list by keys.
            ComboBox types = All(form.ShortcutsGroup).OfType<ComboBox>().OrderBy(c => c.Left).First();
            types.Focus();
            types.DroppedDown = true;
            Press(types, Keys.Down);
            Press(types, Keys.Down);
            Press(types, Keys.Return);
            kept = form.Visible && form.DialogResult == DialogResult.None && !types.DroppedDown;
            overrides = shown();
            Press(types, Keys.Return);
        }));
        string[] headings = { "Name", "Keys", "Type" }, ortho = { "Ortho", "F8", "Temporary override" };
        Assert.Equal(new[] { headings, ortho }, fresh);
        Assert.Equal("Circle", dropped);
        Assert.Equal(new[] { "Unassigned", "Line" }, assignedTo);
        Assert.Equal(1, asked);
        Assert.True(cellKept, "Return in the Keys cell closed the dialog");
        Assert.True(kept, "Return in the open list closed the dialog");
        string[] line = { "Line", "Ctrl+Shift+Q", "Accelerator" }, circle = { "Circle", "Ctrl+Shift+Q", "Accelerator" };
        Assert.Equal(new[] { headings, circle, line, ortho }, rows.Take(1).Concat(rows.Skip(1).OrderBy(r => r[0])));
        Assert.Equal(ortho, overrides.Last());
        MenuAccelerator[] saved = new CustomizationSection(MainFile).MenuGroup.Accelerators.Cast<MenuAccelerator>().ToArray();
        Assert.Equal(new[] { "Line", "Circle" }, saved.Select(a => a.MenuMacroReference.macro.Name));
        Assert.Equal(new[] { "Q", "W" }, saved.Select(a => a.AcceleratorShortcutKey.Substring(a.AcceleratorShortcutKey.Length - 1)));
    }

    /// <summary>The Customize tab's panes laid out, and the command list worked as a user works it: the file's
    /// node reached in the tree, the Keyboard Shortcuts node showing the shortcut keys under their headings, a command chosen in
    /// the list showing its properties and button image, its macro and (a picture's path) small image changed in the grid,
    /// New in the list, rows chosen by Ctrl+click and Shift+click, Ctrl+C pasted on a toolbar, Ctrl+D, a row's menu closed
    /// by Escape and Delete from it by the pointer; OK saves the file.</summary>
    [Fact]
    public void TheCustomizeTabsPanesAreLaidOutAndTheCommandListChangesTheFile()
    {
        CustomizationSection main = AddShortcut("CTRL+ALT+T");
        bool done = false;
        string[] shortcuts = null;
        string chosen = null, deleted = null, duplicated = null;
        string[] copied = null, headings = null;
        int macros = MacroCount(main);
        Control rows = null;
        string image = Path.Combine(dir, "Ann.bmp");
        using (var bitmap = new Bitmap(16, 16))
            bitmap.Save(image, System.Drawing.Imaging.ImageFormat.Bmp);
        WithPluginStrings(() => Run("cui", f =>
        {
            MainForm form = f as MainForm;
            if (form == null)
            {
                // The delete confirmation's Yes, by the pointer.
                Button yes = All(f).OfType<Button>().Single(b => b.Text == "Yes");
                Click(f, Cursor.Position = Center(yes, yes.ClientRectangle));
                return;
            }
            if (done)
                return;
            done = true;
            // The tree fills its pane below the file list and its tools; the file's node is reached.
            AssertLaidOut(form.TheCustomizeTreeView);
            TreeView tree = form.TreeViewControl.TreeView;
            Assert.Equal(form.TheCustomizeTreeView.ClientSize.Height, form.TreeViewControl.Bottom);
            Assert.Same(tree, At(form, Center(tree, tree.Nodes[0].Bounds)));
            CommandListControl commands = form.CommandListControl;
            AssertLaidOut(commands);
            Assert.Equal(commands.ClientSize.Height, commands.ListView.Bottom);
            Assert.All(commands.ListView.Columns.Cast<ColumnHeader>(), c => Assert.True(c.Width >= 18, c.Text));
            // The Keyboard Shortcuts node shows the shortcuts pane with the file's keys.
            TreeNode keys = Nodes(tree.Nodes).First(n => ((CUITreeNode)n).NodeType == NodeTypes.KeyboardShortCuts);
            form.TreeViewControl.TreeView.SelectNodes(new System.Collections.ArrayList { keys });
            AssertLaidOut(form.ShortcutsGroup);
            ListView keysList = All(form.ShortcutsGroup).OfType<ListView>().Single();
            shortcuts = keysList.Items.Cast<ListViewItem>().Select(i => i.SubItems[2].Text).ToArray();
            headings = keysList.Columns.Cast<ColumnHeader>().Select(c => c.Text).ToArray();
            // A command chosen in the list: its properties and its button image pane (the image's name, none here, blank).
            List<CommandListEntry> entries = commands.Entries.Cast<CommandListEntry>().ToList();
            CommandListEntry entry = entries[0];
            chosen = entry.Uid;
            commands.ListView.ScrollToSingleUid(entry.UidPair);
            Assert.False(form.ShortcutsGroup.Visible);
            AssertLaidOut(form.ButtonControl, "nameLabel");
            AssertLaidOut(form.CustPagePropertyControl);
            object selected = form.CustPagePropertyControl.PropertyGrid.SelectedObject;
            TypeDescriptor.GetProperties(selected)["PROP_Name_Macro"].SetValue(selected, "^C^C_textedit");
            // Its small image typed as the full path of a picture.
            TypeDescriptor.GetProperties(selected)["PROP_Name_Small_image"].SetValue(selected, image);
            // Renamed in the list: the name typed, Enter ends the edit.
            commands.CommandRename(entry.UidPair);
            TextBox name = commands.Controls.OfType<TextBox>().Single(t => t.Visible && commands.ListView.Bounds.Contains(t.Bounds));
            name.Text = "Zoom";
            WndProc.Invoke(name, new object[] { Message.Create(name.Handle, 0x102, (IntPtr)'\r', IntPtr.Zero) });
            // New adds a command to the main file; Delete takes another one out.
            commands.CommandNew();
            Assert.Equal(entries.Count + 1, commands.Entries.Count);
            // Rows chosen by the pointer with Ctrl and Shift held (Circle, the new command, Open, Zoom): Ctrl+click the second,
            // Shift+click the fourth (the row between them as well), Ctrl+click the second off again.
            ListView list = commands.ListView;
            rows = (Control)typeof(ListView).GetField("item_control", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(list);
            Action<int, int> clickRow = (i, keys) =>
            {
                Point p = Center(list, list.Items[i].Bounds);
                Send(rows, 0x201, 1 | keys, p);
                Send(rows, 0x202, keys, p);
            };
            Func<int, CommandListEntry> entryAt = i => commands.Entries.Cast<CommandListEntry>().Single(e => e.CommandName == list.Items[i].SubItems[1].Text);
            list.SelectedIndices.Clear();
            list.Focus();
            With(list, Keys.ControlKey, () => clickRow(1, 8));
            With(list, Keys.ShiftKey, () => clickRow(3, 4));
            Assert.Equal(new[] { 1, 2, 3 }, list.SelectedIndices.Cast<int>());
            With(list, Keys.ControlKey, () => clickRow(1, 8));
            Assert.Equal(new[] { 2, 3 }, list.SelectedIndices.Cast<int>());
            // Ctrl+C copies their commands, Ctrl+V on the Draw toolbar in the tree makes them its buttons.
            copied = new[] { 2, 3 }.Select(i => entryAt(i).Uid).ToArray();
            CtrlKey(list, Keys.C);
            form.TreeViewControl.TreeView.SelectNodes(new System.Collections.ArrayList { Nodes(tree.Nodes).First(n => n.Tag is Toolbar && ((Toolbar)n.Tag).Name == "Draw") });
            tree.Focus();
            CtrlKey(tree, Keys.V);
            // The third row alone (a plain click); Ctrl+D duplicates its command.
            list.Focus();
            clickRow(2, 0);
            duplicated = entryAt(2).Uid;
            CtrlKey(list, Keys.D);
            Assert.Equal(entries.Count + 2, commands.Entries.Count);
            // Delete from the menu of another command's row, by the pointer: the first right-click shows the menu made
            // for that row; Escape closes it, and the dialog stays; its Delete is clicked in the menu shown again.
            CommandListEntry other = entries.First(e => e != entry);
            deleted = other.Uid;
            Point row = Center(commands.ListView, Enumerable.Range(0, commands.ListView.VirtualListSize).Select(i => commands.ListView.Items[i]).Single(i => i.SubItems[1].Text == other.CommandName).Bounds);
            int menus = 0;
            using (Timer menuShown = new Timer { Interval = 50 })
            {
                menuShown.Tick += (s, e) =>
                {
                    // The menu on screen (Mono's popup window of it) with its items placed.
                    Menu menu = commands.ListView.ContextMenu;
                    Control popup = menu == null ? null : (Control)typeof(Menu).GetField("Wnd", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(menu);
                    MenuItem delete = menu == null ? null : menu.MenuItems.Cast<MenuItem>().SingleOrDefault(i => i.Text == "CM_Delete");
                    Rectangle bounds = delete == null ? Rectangle.Empty : (Rectangle)typeof(MenuItem).GetField("bounds", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(delete);
                    if (popup == null || !popup.Visible || bounds.IsEmpty)
                        return;
                    menuShown.Stop();
                    if (menus++ == 0)
                    {
                        // Escape (WM_KEYDOWN) for the menu's own loop to read.
                        Type msg = typeof(Control).Assembly.GetType("System.Windows.Forms.Msg");
                        XplatUI.GetMethod("PostMessage", BindingFlags.NonPublic | BindingFlags.Static, null, new[] { typeof(IntPtr), msg, typeof(IntPtr), typeof(IntPtr) }, null)
                            .Invoke(null, new object[] { list.Handle, Enum.ToObject(msg, 0x100), (IntPtr)(int)Keys.Escape, IntPtr.Zero });
                        return;
                    }
                    // The pointer moved onto the item and clicked: while the menu is up the form holds the pointer.
                    Point item = Cursor.Position = Center(popup, bounds);
                    Send(form, 0x201, 1, item);
                    Send(form, 0x202, 0, item);
                };
                Cursor.Position = row;
                for (int shown = 1; shown <= 2; shown++)
                {
                    menuShown.Start();
                    Send(rows, 0x204, 2, row);
                    Send(rows, 0x205, 0, row);
                    Assert.Equal(shown, menus);
                    Assert.Equal(DialogResult.None, form.DialogResult);
                }
            }
            ((Button)form.AcceptButton).PerformClick();
        }));
        Assert.True(done);
        Assert.Contains("Ctrl+Alt+T", shortcuts);
        Assert.Equal(new[] { "Status", "Name", "Keys", "Type", "Source" }, headings);
        CustomizationSection saved = new CustomizationSection(MainFile);
        Assert.Equal("^C^C_textedit", saved.getMenuMacro(chosen).macro.Command);
        Assert.Equal("Zoom", saved.getMenuMacro(chosen).macro.Name);
        Assert.Null(saved.getMenuMacro(deleted));
        Assert.Equal(macros + 1, MacroCount(saved));
        string[] draw = saved.MenuGroup.Toolbars.Cast<Toolbar>().Single(t => t.Name == "Draw").ToolbarItems.Cast<ToolbarButton>().Select(b => b.MacroID).ToArray();
        Assert.Equal(copied, draw.Skip(draw.Length - 2));
        Assert.Equal(2, saved.MenuGroup.MacroGroups.Cast<MacroGroup>().SelectMany(g => g.MenuMacros.Cast<MenuMacro>()).Count(m => m.macro.Command == saved.getMenuMacro(duplicated).macro.Command));
        using (MenuPackage package = new MenuPackage())
        {
            package.OpenPackageForRead(MainFile);
            Assert.True(package.HasPart("Ann.bmp"));
        }
    }

    /// <summary>Replace from the command list's menu: the search dialog laid out on both its tabs, the chosen
    /// command's name in its search box, the tree's rows where a click reaches them; a text of the command's macro
    /// found (Return presses Find), replaced and closed. Then the tree's Find: Return in the open list of earlier
    /// searches takes the entry and keeps the dialog, without searching; it finds a command's node by its name (its
    /// properties' enums read); OK saves the macro.</summary>
    [Fact]
    public void ReplaceFromTheCommandListReplacesTextInAMacroAndTheTreesFindFindsANode()
    {
        string line = null, searched = null, treeFound = null, chosen = null;
        int searches = 0;
        WithPluginStrings(() => Run("cui", f =>
        {
            MainForm form = f as MainForm;
            if (form != null && line == null)
            {
                CommandListEntry entry = form.CommandListControl.Entries.Cast<CommandListEntry>().First(e => e.CommandName == "Line");
                line = entry.Uid;
                form.CommandListControl.ListView.ScrollToSingleUid(entry.UidPair);
                typeof(CommandListView).GetMethod("contextMenuReplace", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form.CommandListControl.ListView, new object[] { null, EventArgs.Empty });
            }
            else if (f is FindReplace && searches % 2 == 0)
            {
                TabControl tabs = All(f).OfType<TabControl>().Single();
                // The tree, every branch filled for the search, has its rows laid out again: a click on a row reaches its node.
                TreeView tree = ((MainForm)f.Owner).TreeViewControl.TreeView;
                for (TreeNode n = tree.TopNode; n != null && n.Bounds.Y < tree.ClientSize.Height; n = n.NextVisibleNode)
                    Assert.Same(n, tree.GetNodeAt(n.Bounds.X + 1, n.Bounds.Y + n.Bounds.Height / 2));
                if (searches++ == 0)
                    foreach (TabPage page in tabs.TabPages)
                    {
                        tabs.SelectedTab = page;
                        AssertLaidOut(page, "labelResult", "labelResultR");
                    }
                ComboBox[] boxes = All(tabs.SelectedTab).OfType<ComboBox>().OrderBy(c => c.Top).ToArray();
                Label result = All(tabs.SelectedTab).OfType<Label>().Single(l => l.Name.StartsWith("labelResult"));
                searched = searched ?? boxes[0].Text;
                boxes[0].Text = searches == 1 ? "_line" : "circle";
                if (searches == 1)
                    boxes[1].Text = "_pline";
                else
                {
                    // The earlier search chosen in the open list by keys.
                    boxes[0].Focus();
                    boxes[0].DroppedDown = true;
                    Press(boxes[0], Keys.Down);
                    Press(boxes[0], Keys.Return);
                    chosen = (f.Visible && !boxes[0].DroppedDown ? "kept " : "closed ") + boxes[0].Text + " " + result.Text;
                    boxes[0].Text = "circle";
                }
                Press(boxes[0], Keys.Return);
                if (searches == 1)
                    All(tabs.SelectedTab).OfType<Button>().Single(b => b.Text == "Replace").PerformClick();
                treeFound = result.Text;
                All(tabs.SelectedTab).OfType<Button>().Single(b => b.Text == "Close").PerformClick();
            }
            else if (form != null && searches % 2 == 1 && FindReplace.Instance == null)
            {
                if (searches++ == 1)
                    form.doFindReplace2(form.TreeViewControl.TreeView, false);
                else
                    ((Button)form.AcceptButton).PerformClick();
            }
        }));
        Assert.Equal("Line", searched);
        Assert.Equal("kept _line ", chosen);
        Assert.StartsWith("DLG_Find_Search_string_found DLG_Find_tree_node 'Circle'", treeFound);
        Assert.Equal("^C^C_pline", new CustomizationSection(MainFile).getMenuMacro(line).macro.Command);
    }

    /// <summary>Customize workspace from the workspace's menu: the tree's check boxes show the workspace's
    /// toolbars (Draw ticked, Mine not) and of the ribbon its tabs only, the user ticks Mine and leaves the
    /// mode (the ribbon's other nodes back once); OK saves the workspace showing both.</summary>
    [Fact]
    public void CustomizeWorkspaceTicksAToolbarTheWorkspaceThenShows()
    {
        CustomizationSection main = new CustomizationSection(MainFile);
        new Toolbar("Mine", main.MenuGroup);
        Assert.True(main.Save());
        bool done = false;
        bool[] shown = null;
        string[] ribbonShown = null, ribbonAfter = null;
        Run("cui", f =>
        {
            MainForm form = f as MainForm;
            if (form == null || done)
                return;
            done = true;
            MultiSelectTreeview tree = form.TreeViewControl.TreeView;
            Func<TreeNode, Type, TreeNode[]> under = (n, tag) => { n.Expand(); return n.Nodes.Cast<TreeNode>().Where(k => tag.IsInstanceOfType(k.Tag)).ToArray(); };
            TreeNode workspace = under(under(tree.Nodes[0], typeof(WorkspaceCollection))[0], typeof(Workspace))[0];
            ContextMenu menu = new ContextMenu();
            typeof(CUITreeNode).GetMethod("addContextMenuItems", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(workspace, new object[] { menu });
            menu.MenuItems.Cast<MenuItem>().Single(i => i.Text == "CM_PopulateWorkspace").PerformClick();
            TreeNode[] toolbars = under(under(tree.Nodes[0], typeof(ToolbarCollection))[0], typeof(Toolbar));
            TreeNode draw = toolbars.Single(n => ((Toolbar)n.Tag).Name == "Draw"), mine = toolbars.Single(n => ((Toolbar)n.Tag).Name == "Mine");
            shown = new[] { draw.Checked, mine.Checked };
            // Of the ribbon only its tabs are offered; the rest comes back once when the mode ends.
            TreeNode ribbon = tree.Nodes[0].Nodes.Cast<TreeNode>().Single(n => n.GetType().Name == "CUIRootRibbonNode");
            ribbonShown = ribbon.Nodes.Cast<TreeNode>().Select(n => n.GetType().Name).ToArray();
            // The user's click on Mine's check box.
            mine.Checked = true;
            Assert.Equal(2, tree.GetCheckState(mine));
            form.PopuplateWorkspaceModeDone();
            ribbonAfter = ribbon.Nodes.Cast<TreeNode>().Select(n => n.GetType().Name).ToArray();
            ((Button)form.AcceptButton).PerformClick();
        });
        Assert.Equal(new[] { true, false }, shown);
        Assert.Equal(new[] { "CUIRootRibbonTabsNode" }, ribbonShown);
        Assert.Equal(ribbonAfter.Distinct(), ribbonAfter);
        CustomizationSection saved = new CustomizationSection(MainFile);
        Assert.Equal(new[] { "Draw", "Mine" }, saved.Workspaces[0].WorkspaceToolbars.Cast<WorkspaceToolbar>()
            .Where(t => t.Display == 1).Select(t => saved.getToolbar(t.ToolbarId).Name).OrderBy(n => n));
    }

    /// <summary>The Transfer tab's file lists hold the files of earlier sessions (kept in the user's settings) with
    /// the main file; the new file's half shows the new file as its own; the list is written back with them.</summary>
    [Fact]
    public void TheTransferTabKeepsTheRecentFilesOfEarlierSessions()
    {
        string earlier = Path.Combine(dir, "dimtools.cuix");
        File.Copy(Path.Combine(Bin, "..", "samples", "dimtools.cuix"), earlier);
        // The list an earlier session wrote; this session starts without one in memory.
        TransferTreeView.MRUFiles.Clear();
        TransferTreeView.MRUFiles.Add(earlier);
        TransferTreeView.StoreMRUToRegistry();
        TransferTreeView.MRUFiles.Clear();
        string[] files = null;
        string newFile = null;
        Run("cuiimport", f =>
        {
            MainForm form = f as MainForm;
            if (form == null || files != null)
                return;
            ComboBox left = form.getLeftTransferTreeView.Controls.OfType<ComboBox>().Single();
            files = left.Items.Cast<System.Data.DataRowView>().Select(r => r[1] as string).ToArray();
            newFile = form.getRightTransferTreeView.Controls.OfType<ComboBox>().Single().Text;
            form.BeginInvoke((Action)form.Close);
        });
        Assert.Contains(earlier, files);
        Assert.Contains(MainFile, files);
        Assert.Equal("DLG_NewFile", newFile);
        TransferTreeView.LoadMRUFromRegistry();
        Assert.Contains(earlier, TransferTreeView.MRUFiles.Cast<string>());
    }

    /// <summary>A toolbar dropped on the Transfer tab's main file that has a toolbar of its name (under another
    /// alias): the question shows every answer, reached by the pointer; Rename all keeps both, the copy renamed.</summary>
    [Fact]
    public void TheTransferTabAsksWhatToDoWithAToolbarOfTheSameName()
    {
        CustomizationSection main = new CustomizationSection(MainFile);
        new Toolbar("Dimension", main.MenuGroup).Aliases[0] = "Mine";
        Assert.True(main.Save());
        string source = Path.Combine(dir, "dimtools.cuix");
        File.Copy(Path.Combine(Bin, "..", "samples", "dimtools.cuix"), source);
        bool done = false, asked = false;
        Run("cuiimport", f =>
        {
            if (f is MsgBox)
            {
                AssertLaidOut(f);
                asked = true;
                Button renameAll = All(f).OfType<Button>().Single(b => b.Text == "Rename all");
                Click(f, Center(renameAll, renameAll.ClientRectangle));
                return;
            }
            MainForm form = f as MainForm;
            if (form == null)
            {
                // The right-hand tree's Open takes the file to import from.
                ComboBox fileName = All(f).OfType<ComboBox>().FirstOrDefault(c => c.GetType() == typeof(ComboBox) && !c.Text.Contains("(*."));
                if (fileName != null)
                {
                    fileName.Text = source;
                    All(f).OfType<Button>().First(b => b.Text == "Open").PerformClick();
                }
                return;
            }
            if (done)
                return;
            done = true;
            TransferTreeView left = form.getLeftTransferTreeView, right = form.getRightTransferTreeView;
            typeof(TransferTreeView).GetMethod("OnOpen", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(right, null);
            // The toolbar dropped on the main file's toolbars (the drop's paste).
            TreeNode dimension = Nodes(right.TreeViewControl.TreeView.Nodes).First(n => n.Tag is Toolbar);
            TreeNode toolbars = left.TreeViewControl.TreeView.Nodes.Cast<TreeNode>().First(n => n.Tag is ToolbarCollection);
            typeof(MultiSelectTreeview).GetMethod("pasteTreeNode", BindingFlags.NonPublic | BindingFlags.Instance, null, new[] { typeof(System.Collections.ArrayList), typeof(CUITreeNode) }, null)
                .Invoke(left.TreeViewControl.TreeView, new object[] { new System.Collections.ArrayList { dimension }, toolbars });
            ((Button)form.AcceptButton).PerformClick();
        });
        Assert.True(asked);
        Toolbar[] saved = new CustomizationSection(MainFile).MenuGroup.Toolbars.Cast<Toolbar>().Where(t => t.Name.EndsWith("Dimension")).ToArray();
        Assert.Equal(2, saved.Length);
        Assert.Equal(new[] { "^C^C_dimlinear", "^C^C_dimaligned" }, saved.Single(t => t.Name != "Dimension").ToolbarItems.Cast<ToolbarButton>().Select(b => b.MenuMacroReference.macro.Command));
    }
}
