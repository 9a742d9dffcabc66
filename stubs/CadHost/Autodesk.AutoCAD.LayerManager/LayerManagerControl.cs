// Stand-in for the CAD program's Layer Manager control (Autodesk.AutoCAD.LayerManager.LayerManagerControl,
// LayerViewManager, LayerFilter, MenuItem, ToolBarButton and their events): the filter tree and the
// layer list of the current drawing, each with its toolbar and context menu. After each change of
// the lists, each button and menu item asks its Update handlers whether it is enabled; a button
// whose Tag is a menu item runs that item's Click. A layer without a description asks the
// LayerDescriptionMissing handlers for one. The filter tree's toolbar holds only what plug-ins add;
// it shares its images with the list's toolbar.
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.AutoCAD.LayerManager
{
    public class UpdateUIEventArgs : EventArgs
    {
        internal UpdateUIEventArgs(bool enabled) { Enabled = enabled; }

        public bool Enabled { get; set; }
    }

    public delegate void UpdateUIHandler(object sender, UpdateUIEventArgs e);

    public class LayerDescriptionMissingEventArgs : EventArgs
    {
        internal string Description { get; private set; }

        public void SetDescription(string description) { Description = description; }
    }

    /// <summary>The sender is the layer's LayerTableRecord.</summary>
    public delegate void LayerDescriptionMissingHandler(object sender, LayerDescriptionMissingEventArgs e);

    public class MenuItem : System.Windows.Forms.MenuItem
    {
        public event UpdateUIHandler Update;

        internal void OnUpdate(UpdateUIEventArgs e)
        {
            if (Update != null)
                Update(this, e);
        }

        /// <summary>The stand-in's drawing sends no notice of changed objects: after a click (by the pointer,
        /// on a button or in a menu) the open palette lists the layers again, as LAYERCLICK does.</summary>
        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            if (PaletteHost.OpenControl != null)
                PaletteHost.OpenControl.UpdateLayerManagerRequest(LayerManagerControl.RestoreType.Filter, false);
        }
    }

    public class ToolBarButton : System.Windows.Forms.ToolBarButton
    {
        public event UpdateUIHandler Update;

        internal void OnUpdate(UpdateUIEventArgs e)
        {
            if (Update != null)
                Update(this, e);
        }
    }

    /// <summary>A layer filter of the tree: "All" lists every layer, "All Used Layers" those that
    /// entities are on; only the first can hold nested filters.</summary>
    public sealed class LayerFilter
    {
        internal LayerFilter(string name, bool allowNested) { Name = name; AllowNested = allowNested; }

        public string Name { get; private set; }

        public bool AllowNested { get; private set; }
    }

    public sealed class LayerViewManager
    {
        internal LayerViewManager() { CurrentFilter = Filters[0]; }

        internal readonly LayerFilter[] Filters = { new LayerFilter("All", true), new LayerFilter("All Used Layers", false) };

        public Database CurrentDatabase { get { return Application.DocumentManager.MdiActiveDocument.Database; } }

        public LayerFilter CurrentFilter { get; internal set; }

        internal bool Shows(LayerTableRecord layer)
        {
            return CurrentFilter == Filters[0] || CurrentDatabase.Objects.OfType<Entity>().Any(e => !e.IsErased && e.Database == CurrentDatabase && string.Equals(e.Layer, layer.Name, StringComparison.OrdinalIgnoreCase));
        }
    }

    public class LayerManagerControl : UserControl
    {
        public enum RestoreType { Filter }

        public class DbObjectUpdatedEventArgs : EventArgs
        {
            public bool UpdateLayerManager { get; set; }
        }

        private readonly TreeView filters = new TreeView { Name = "FilterTree", HideSelection = false, Location = new Point(0, 28), Size = new Size(180, 370) };
        private readonly ListView layers = new ListView { Name = "LayerList", View = View.Details, FullRowSelect = true, HideSelection = false, MultiSelect = false, Location = new Point(184, 28), Size = new Size(450, 370) };

        public LayerManagerControl()
        {
            Size = new Size(640, 400);
            LayerViewManager = new LayerViewManager();
            TreeToolBar = new ToolBar { Name = "TreeToolBar", Dock = DockStyle.None, AutoSize = false, Wrappable = false, Appearance = ToolBarAppearance.Flat, Location = new Point(0, 0), Size = new Size(60, 26), ImageList = new ImageList() };
            TreeToolBar.ImageList.Images.Add(new Bitmap(16, 16));
            TreeToolBar.ImageList.Images.Add(new Bitmap(16, 16));
            ListToolBar = new ToolBar { Name = "ListToolBar", Dock = DockStyle.None, AutoSize = false, Wrappable = false, Appearance = ToolBarAppearance.Flat, Location = new Point(184, 0), Size = new Size(60, 26), ImageList = TreeToolBar.ImageList };
            ListToolBar.Buttons.Add(new ToolBarButton { ImageIndex = 0, ToolTipText = "New Layer", Tag = Item("New Layer", (s, e) => NewLayer()) });
            ListToolBar.Buttons.Add(new ToolBarButton { ImageIndex = 1, ToolTipText = "Set Current", Tag = Item("Set Current", (s, e) => SetCurrent()) });
            ListStatusBar = new StatusBar { Name = "ListStatusBar", Dock = DockStyle.None, SizingGrip = false, Location = new Point(248, 0), Size = new Size(386, 26) };
            TreeContextMenu = new ContextMenu(new[] { "Visibility", "Lock", "-", "New Properties Filter...", "New Group Filter", "-", "Rename", "Delete", "-", "Select Layers" }.Select(t => (System.Windows.Forms.MenuItem)Item(t, null)).ToArray());
            ListContextMenu = new ContextMenu(new System.Windows.Forms.MenuItem[] { Item("Set Current", (s, e) => SetCurrent()), Item("New Layer", (s, e) => NewLayer()), Item("-", null), Item("Select All", (s, e) => { foreach (ListViewItem i in layers.Items) i.Selected = true; }), Item("-", null) });
            TreeToolBar.ButtonClick += ButtonClick;
            ListToolBar.ButtonClick += ButtonClick;
            filters.ContextMenu = TreeContextMenu;
            layers.ContextMenu = ListContextMenu;
            layers.Columns.Add("Name", 150);
            layers.Columns.Add("Description", 280);
            filters.AfterSelect += (s, e) =>
            {
                if (e.Node.Tag == LayerViewManager.CurrentFilter)
                    return;
                LayerViewManager.CurrentFilter = (LayerFilter)e.Node.Tag;
                UpdateLayerManagerRequest(RestoreType.Filter, false);
            };
            layers.SelectedIndexChanged += (s, e) => UpdateUI();
            // Plug-ins widen the tree's toolbar for the buttons they add; the list's toolbar lies above the part
            // that reaches under it.
            Controls.AddRange(new Control[] { ListToolBar, TreeToolBar, ListStatusBar, filters, layers });
        }

        private static MenuItem Item(string text, EventHandler click)
        {
            MenuItem item = new MenuItem { Text = text, Enabled = click != null || text == "-" };
            if (click != null)
                item.Click += click;
            return item;
        }

        public ToolBar TreeToolBar { get; private set; }

        public ToolBar ListToolBar { get; private set; }

        public StatusBar ListStatusBar { get; private set; }

        public ContextMenu TreeContextMenu { get; private set; }

        public ContextMenu ListContextMenu { get; private set; }

        public LayerViewManager LayerViewManager { get; private set; }

        public event LayerDescriptionMissingHandler LayerDescriptionMissing;

#pragma warning disable 67 // The stand-in's drawing sends no notice of changed objects.
        public event EventHandler<DbObjectUpdatedEventArgs> DbObjectUpdated;
#pragma warning restore 67

        /// <summary>The layer whose row has the focus in the list, else ObjectId.Null.</summary>
        public ObjectId GetLayerIdInFocus()
        {
            return layers.FocusedItem == null ? ObjectId.Null : (ObjectId)layers.FocusedItem.Tag;
        }

        /// <summary>Lists the filters and the layers of the current filter again, then updates the buttons.</summary>
        public void UpdateLayerManagerRequest(RestoreType restoreType, bool value)
        {
            if (filters.Nodes.Count == 0)
                filters.Nodes.AddRange(LayerViewManager.Filters.Select(f => new TreeNode(f.Name) { Tag = f }).ToArray());
            ObjectId focused = GetLayerIdInFocus();
            layers.Items.Clear();
            Database db = LayerViewManager.CurrentDatabase;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                foreach (ObjectId id in (LayerTable)tr.GetObject(db.LayerTableId, OpenMode.ForRead))
                {
                    LayerTableRecord layer = (LayerTableRecord)tr.GetObject(id, OpenMode.ForRead);
                    if (!LayerViewManager.Shows(layer))
                        continue;
                    string description = layer.Description;
                    if (string.IsNullOrEmpty(description) && LayerDescriptionMissing != null)
                    {
                        LayerDescriptionMissingEventArgs e = new LayerDescriptionMissingEventArgs();
                        PaletteHost.Raise(() => LayerDescriptionMissing(layer, e));
                        description = e.Description;
                    }
                    ListViewItem row = layers.Items.Add(new ListViewItem(new[] { layer.Name, description ?? "" }) { Tag = id });
                    row.Focused = row.Selected = id == focused;
                }
                tr.Commit();
            }
            ListStatusBar.Text = LayerViewManager.CurrentFilter.Name + ": " + layers.Items.Count + " layers";
            UpdateUI();
        }

        /// <summary>Asks the Update handlers of each context menu item and toolbar button (and of the
        /// menu item in its Tag) whether it is enabled.</summary>
        private void UpdateUI()
        {
            foreach (MenuItem item in TreeContextMenu.MenuItems.OfType<MenuItem>().Concat(ListContextMenu.MenuItems.OfType<MenuItem>()))
            {
                UpdateUIEventArgs e = new UpdateUIEventArgs(item.Enabled);
                item.OnUpdate(e);
                item.Enabled = e.Enabled;
            }
            foreach (ToolBarButton button in TreeToolBar.Buttons.OfType<ToolBarButton>().Concat(ListToolBar.Buttons.OfType<ToolBarButton>()))
            {
                UpdateUIEventArgs e = new UpdateUIEventArgs(button.Enabled);
                button.OnUpdate(e);
                MenuItem item = button.Tag as MenuItem;
                if (item != null)
                    item.OnUpdate(e);
                button.Enabled = e.Enabled;
            }
        }

        /// <summary>A user's click on the palette (host command LAYERCLICK): the toolbar button with that
        /// tooltip, else the context menu item with that text ("menu>item" for an item of its submenu,
        /// which is built as it opens), else the row of the layer of that name (it takes the focus).
        /// False when nothing enabled has that name.</summary>
        internal bool ClickItem(string name)
        {
            UpdateUI();
            ToolBarButton button = TreeToolBar.Buttons.OfType<ToolBarButton>().Concat(ListToolBar.Buttons.OfType<ToolBarButton>()).FirstOrDefault(b => b.ToolTipText == name);
            System.Windows.Forms.MenuItem item = FindItem(TreeContextMenu.MenuItems, name) ?? FindItem(ListContextMenu.MenuItems, name);
            ListViewItem row = layers.Items.Cast<ListViewItem>().FirstOrDefault(i => i.Text == name);
            if (button != null && button.Enabled)
                ButtonClick(this, new ToolBarButtonClickEventArgs(button));
            else if (button == null && item != null && item.Enabled)
                item.PerformClick();
            else if (button == null && item == null && row != null)
                row.Focused = row.Selected = true;
            else
                return false;
            return true;
        }

        private static System.Windows.Forms.MenuItem FindItem(Menu.MenuItemCollection items, string path)
        {
            string[] names = path.Split(new[] { '>' }, 2);
            System.Windows.Forms.MenuItem item = items.Cast<System.Windows.Forms.MenuItem>().FirstOrDefault(i => i.Text == names[0]);
            if (item == null || names.Length == 1)
                return item;
            item.PerformSelect();
            return FindItem(item.MenuItems, names[1]);
        }

        private void ButtonClick(object sender, ToolBarButtonClickEventArgs e)
        {
            System.Windows.Forms.MenuItem item = e.Button.Tag as System.Windows.Forms.MenuItem;
            if (item != null)
                item.PerformClick();
        }

        /// <summary>Adds a layer named Layer1, Layer2, ... (the first free name).</summary>
        private void NewLayer()
        {
            Database db = LayerViewManager.CurrentDatabase;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                LayerTable table = (LayerTable)tr.GetObject(db.LayerTableId, OpenMode.ForWrite);
                int n = 1;
                while (table.Has("Layer" + n))
                    n++;
                table.Add(new LayerTableRecord { Name = "Layer" + n });
                tr.Commit();
            }
            UpdateLayerManagerRequest(RestoreType.Filter, false);
        }

        private void SetCurrent()
        {
            ObjectId id = GetLayerIdInFocus();
            if (id.IsValid)
                LayerViewManager.CurrentDatabase.Clayer = id;
        }
    }
}
