// Autodesk.Map.Metadata.Common: the map add-on's shared metadata library (the property tree: a grid whose rows are the
// expanded nodes of a tree, name and value columns), for its callers in 058-063 and 123.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Windows.Forms;
using System.Xml;

namespace Autodesk.Map.Metadata.Common.UI
{
    /// <summary>
    /// Handed to the node's and the view's Before/After Add/Remove hooks. A Cancel set by any
    /// BeforeAdd or BeforeRemove hook makes the collection drop the change without raising After.
    /// </summary>
    public class PropertyTreeNodeEventArgs : EventArgs
    {
        public PropertyTreeNodeEventArgs(PropertyTreeNode node) { Node = node; }
        public PropertyTreeNode Node { get; private set; }
        public bool Cancel { get; set; }
    }

    /// <summary>
    /// Carries the grid's editing control, the current node, the cell's formatted value at edit
    /// start and the cell style to OnInitializeEditingControl, which passes them to the handler.
    /// </summary>
    public class PropertyTreeViewInitializeEditingControlEventArgs : EventArgs
    {
        public PropertyTreeViewInitializeEditingControlEventArgs(Control editingControl, PropertyTreeNode node, object initialFormattedValue, DataGridViewCellStyle cellStyle)
        {
            EditingControl = editingControl; Node = node; InitialFormattedValue = initialFormattedValue; CellStyle = cellStyle;
        }
        public Control EditingControl { get; private set; }
        public PropertyTreeNode Node { get; private set; }
        public object InitialFormattedValue { get; private set; }
        public DataGridViewCellStyle CellStyle { get; private set; }
    }

    /// <summary>
    /// Subscribers of NodeOverviewContentNeeded fill Content; it stays null when nobody sets it.
    /// </summary>
    public class PropertyTreeViewNodeOverviewContentNeededEventArgs : EventArgs
    {
        public PropertyTreeViewNodeOverviewContentNeededEventArgs(PropertyTreeNode node) { Node = node; }
        public PropertyTreeNode Node { get; private set; }
        public string Content { get; set; }
    }

    public delegate void PropertyTreeNodeEventHandler(object sender, PropertyTreeNodeEventArgs e);
    /// <summary>
    /// The callback of PropertyTreeNode.Visit, called once per node.
    /// </summary>
    public delegate void PropertyTreeNodeVisitHandler(PropertyTreeNode node);

    public delegate void PropertyTreeViewNodeOverviewContentNeededEventHandler(object sender, PropertyTreeViewNodeOverviewContentNeededEventArgs e);

    /// <summary>Child nodes of a node; adding and removing tells the tree view and the parent node.</summary>
    public class PropertyTreeNodeCollection : Collection<PropertyTreeNode>
    {
        /// <summary>The child nodes in use (those the view shows).</summary>
        public int UsedCount { get { int n = 0; foreach (PropertyTreeNode c in this) if (c.Visible) n++; return n; } }

        /// <summary>
        /// PropertyTreeNode always passes itself as the owner. With a null owner, no events are
        /// raised and added items get a null Parent.
        /// </summary>
        readonly PropertyTreeNode _owner;
        public PropertyTreeNodeCollection(PropertyTreeNode owner) { _owner = owner; }

        /// <summary>
        /// The owner's BeforeAdd runs first, and a cancel leaves the collection unchanged. Parent
        /// is set before the insert, so the AfterAdd hooks, and the view's RefreshRows that
        /// AfterAdd triggers, already see the node linked into the tree.
        /// </summary>
        protected override void InsertItem(int index, PropertyTreeNode item)
        {
            PropertyTreeNodeEventArgs e = new PropertyTreeNodeEventArgs(item);
            if (_owner != null) _owner.RaiseBeforeAdd(e);
            if (e.Cancel) return;
            item.Parent = _owner;
            base.InsertItem(index, item);
            if (_owner != null) _owner.RaiseAfterAdd(e);
        }

        /// <summary>
        /// Parent is cleared only after removal, so BeforeRemove hooks still see the node attached,
        /// while AfterRemove hooks and the row rebuild see it detached.
        /// </summary>
        protected override void RemoveItem(int index)
        {
            PropertyTreeNode item = this[index];
            PropertyTreeNodeEventArgs e = new PropertyTreeNodeEventArgs(item);
            if (_owner != null) _owner.RaiseBeforeRemove(e);
            if (e.Cancel) return;
            base.RemoveItem(index);
            item.Parent = null;
            if (_owner != null) _owner.RaiseAfterRemove(e);
        }
    }

    /// <summary>A node of the property tree: a named value, or a group of child nodes.</summary>
    public class PropertyTreeNode
    {
        protected string _name;
        /// <summary>
        /// Exposed through ToolButtons as an IList, so callers add a row's tool buttons directly to
        /// this list.
        /// </summary>
        protected List<IMenuStripItem> _toolButtons = new List<IMenuStripItem>();
        PropertyTreeNodeCollection _nodes;
        /// <summary>
        /// Set only for nodes built with a view and for a view's root; every other node finds its
        /// view through its parent.
        /// </summary>
        PropertyTreeView _propertyTreeView;
        bool _valid = true;
        bool _readOnly;
        string _value;
        object _data;
        string _displayName;
        PropertyTreeNodeType _nodeType = PropertyTreeNodeType.NORMAL;

        /// <summary>
        /// A new node is visible and has an empty child collection that it owns.
        /// </summary>
        public PropertyTreeNode() { _nodes = new PropertyTreeNodeCollection(this); Visible = true; }
        /// <summary>
        /// A node built with a view keeps that view wherever it is attached, because the
        /// PropertyTreeView getter prefers the node's own view over its parent's.
        /// </summary>
        public PropertyTreeNode(PropertyTreeView view) : this() { _propertyTreeView = view; }

        public virtual string Name { get { return _name; } set { _name = value; } }
        /// <summary>
        /// Falls back to Name only when no display name is set (null); an empty string is shown as
        /// empty.
        /// </summary>
        public virtual string DisplayName { get { return _displayName ?? Name; } set { _displayName = value; } }
        public virtual string Value { get { return _value; } set { _value = value; } }
        public virtual object Data { get { return _data; } set { _data = value; } }
        public virtual bool ReadOnly { get { return _readOnly; } set { _readOnly = value; } }
        public virtual bool Valid { get { return _valid; } set { _valid = value; } }
        public virtual PropertyTreeNodeType NodeType { get { return _nodeType; } set { _nodeType = value; } }
        public virtual PropertyTreeNodeDataType DataType { get; set; }
        public virtual PropertyTreeNodeConditionality Conditionality { get; set; }
        public string ErrorMessage { get; set; }
        public bool IsHighlight { get; set; }
        public bool IsInitialized { get; set; }
        /// <summary>
        /// AddRows hides the row of a node with Visible false; UsedCount counts the children with
        /// Visible true.
        /// </summary>
        public bool Visible { get; set; }
        public Rectangle ErrorsBounds { get; set; }
        public IList<IMenuStripItem> ToolButtons { get { return _toolButtons; } }
        public object Tag { get; set; }

        /// <summary>
        /// Only PropertyTreeNodeCollection sets this, when a node is inserted or removed.
        /// </summary>
        public PropertyTreeNode Parent { get; internal set; }
        public PropertyTreeNodeCollection Nodes { get { return _nodes; } }
        /// <summary>
        /// False for a new node; only Expand, Collapse, ExpandAll and CollapseAll change it.
        /// </summary>
        public bool IsExpanded { get; private set; }

        /// <summary>The node's position among its parent's children.</summary>
        public int Index { get { return Parent == null ? 0 : Parent.Nodes.IndexOf(this); } }

        /// <summary>
        /// Null for a parentless node or a last child. Example: for the third of three children,
        /// Index + 1 = 3 is not below Count 3, so the result is null. Each Index read is a linear
        /// IndexOf.
        /// </summary>
        public PropertyTreeNode NextSiblingNode
        {
            get { return Parent == null || Index + 1 >= Parent.Nodes.Count ? null : Parent.Nodes[Index + 1]; }
        }

        /// <summary>The tree view showing the node (its own, else its parent's).</summary>
        public PropertyTreeView PropertyTreeView
        {
            // Walks up the parents until a node with its own view is found; the result is null
            // when no ancestor has one.
            get { return _propertyTreeView ?? (Parent != null ? Parent.PropertyTreeView : null); }
            internal set { _propertyTreeView = value; }
        }

        /// <summary>Depth below the tree's (hidden) root: its children are level 0.</summary>
        public int Level { get { return Parent == null ? -1 : Parent.Level + 1; } }

        /// <summary>The grid row showing the node, -1 when it has none.</summary>
        public int RowIndex { get { return PropertyTreeView == null ? -1 : PropertyTreeView.RowIndexOf(this); } }

        /// <summary>
        /// The new node is bound straight to this node's view, so it resolves the view even before
        /// it is added anywhere. Subclasses override this to create their own node type.
        /// </summary>
        public virtual PropertyTreeNode CreateNewNode() { return new PropertyTreeNode(PropertyTreeView); }

        /// <summary>Calls handler on node and on each node below it, parents first.</summary>
        public static void Visit(PropertyTreeNode node, PropertyTreeNodeVisitHandler handler)
        {
            // A null node is skipped, which also ends the recursion.
            if (node == null) return;
            handler(node);
            // The children are copied after handler(node) has run. Children that the handler added
            // to node are therefore visited, while changes to node's children made during the
            // child visits do not disturb the foreach.
            foreach (PropertyTreeNode child in new List<PropertyTreeNode>(node.Nodes)) Visit(child, handler);
        }

        /// <summary>
        /// Each of these changes the flag and then rebuilds every row of the view, because
        /// RefreshRows recreates the whole grid. ExpandAll and CollapseAll set the flag on the
        /// whole subtree first and then rebuild once.
        /// </summary>
        public void Expand() { IsExpanded = true; Refresh(); }
        public void Collapse() { IsExpanded = false; Refresh(); }
        public void ExpandAll() { Visit(this, n => n.IsExpanded = true); Refresh(); }
        public void CollapseAll() { Visit(this, n => n.IsExpanded = false); Refresh(); }

        /// <summary>
        /// Does nothing for a node that has no view.
        /// </summary>
        void Refresh() { if (PropertyTreeView != null) PropertyTreeView.RefreshRows(); }

        /// <summary>
        /// The node's own hook runs before the view's, and both get the same args, so a Cancel set
        /// by either reaches the collection. The view's After hooks rebuild the rows.
        /// </summary>
        internal void RaiseBeforeAdd(PropertyTreeNodeEventArgs e) { OnBeforeAdd(this, e); if (PropertyTreeView != null) PropertyTreeView.RaiseBeforeAdd(e); }
        internal void RaiseAfterAdd(PropertyTreeNodeEventArgs e) { OnAfterAdd(this, e); if (PropertyTreeView != null) PropertyTreeView.RaiseAfterAdd(e); }
        internal void RaiseBeforeRemove(PropertyTreeNodeEventArgs e) { OnBeforeRemove(this, e); if (PropertyTreeView != null) PropertyTreeView.RaiseBeforeRemove(e); }
        internal void RaiseAfterRemove(PropertyTreeNodeEventArgs e) { OnAfterRemove(this, e); if (PropertyTreeView != null) PropertyTreeView.RaiseAfterRemove(e); }

        protected virtual void OnBeforeAdd(object sender, PropertyTreeNodeEventArgs e) { }
        protected virtual void OnAfterAdd(object sender, PropertyTreeNodeEventArgs e) { }
        protected virtual void OnBeforeRemove(object sender, PropertyTreeNodeEventArgs e) { }
        protected virtual void OnAfterRemove(object sender, PropertyTreeNodeEventArgs e) { }
    }

    /// <summary>A grid row of the property tree, showing one node.</summary>
    public class PropertyTreeViewRow : DataGridViewRow
    {
        /// <summary>
        /// Set by AddRows for each row it creates; the grid's row template is this type, so its
        /// rows can be cast to it.
        /// </summary>
        public PropertyTreeNode Node { get; set; }
    }

    /// <summary>
    /// A node's value cell: edited with the control the tree's handler names for the node (else a text box). A custom
    /// control gets the node's text and a copy of its element (in a document of its own) to edit.
    /// </summary>
    public class PropertyTreeViewCell : DataGridViewTextBoxCell
    {
        /// <summary>
        /// Null for a shared row, whose RowIndex is -1, or for a cell that is not in a row.
        /// </summary>
        PropertyTreeNode Node { get { return RowIndex < 0 || OwningRow == null ? null : ((PropertyTreeViewRow)OwningRow).Node; } }

        IPropertyTreeViewHandler Handler
        {
            // Null when the cell has no node, the node has no view, or the view has no Handler.
            get { PropertyTreeNode node = Node; return node == null || node.PropertyTreeView == null ? null : node.PropertyTreeView.Handler; }
        }

        /// <summary>
        /// The grid creates its editing control from this type. When there is no handler, or the
        /// handler returns null for the node, the text box cell's own editor type is used.
        /// </summary>
        public override Type EditType
        {
            get
            {
                Type type = Handler == null ? null : Handler.ConstructEditingType(Node);
                return type ?? base.EditType;
            }
        }

        public override void InitializeEditingControl(int rowIndex, object initialFormattedValue, DataGridViewCellStyle dataGridViewCellStyle)
        {
            // Any other editor is initialised by the text box cell's base code. For a custom
            // editor, the base code is not called, and the editor gets the node's text and data
            // instead.
            DataGridViewCustomEditingControl custom = DataGridView.EditingControl as DataGridViewCustomEditingControl;
            if (custom == null) { base.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle); return; }
            PropertyTreeNode node = Node;
            object data = node.Data;
            // An XmlElement is deep-copied into a document of its own, so edits in the control
            // leave the node's element untouched until CellEndEdit assigns the result to
            // node.Data. Data of any other kind is passed on as the same object.
            XmlElement element = data as XmlElement;
            if (element != null)
            {
                XmlDocument copy = new XmlDocument();
                copy.AppendChild(copy.ImportNode(element, true));
                data = copy.DocumentElement;
            }
            custom.Value = new DataGridViewCustomEditingValue(node.Value, data);
        }
    }

    /// <summary>The property tree's grid: Tab and Shift+Tab are handed to the tree, which moves to the next editable row.</summary>
    public class CustomDataGridView : DataGridView
    {
        public event KeyEventHandler ProcessTabKey;
        public event KeyEventHandler ProcessShiftTabKey;

        protected override bool ProcessDialogKey(Keys keyData)
        {
            // Masking with KeyCode matches Tab under any modifier. Shift selects
            // ProcessShiftTabKey; Tab alone, or with Ctrl or Alt, selects ProcessTabKey. Only when
            // the chosen handler sets Handled is the key consumed; otherwise the grid's own Tab
            // handling runs.
            if ((keyData & Keys.KeyCode) == Keys.Tab)
            {
                KeyEventArgs e = new KeyEventArgs(keyData);
                KeyEventHandler h = (keyData & Keys.Shift) == Keys.Shift ? ProcessShiftTabKey : ProcessTabKey;
                if (h != null) { h(this, e); if (e.Handled) return true; }
            }
            return base.ProcessDialogKey(keyData);
        }
    }

    /// <summary>Plus/minus icons of the tree.</summary>
    public static class GraphicUtility
    {
        /// <summary>
        /// The boolean passed to DrawBox adds the vertical stroke, so expand draws a plus and
        /// collapse draws a minus.
        /// </summary>
        public static void DrawExpandIcon(Graphics g, Point at, Color back) { DrawBox(g, at, back, true); }
        public static void DrawCollapseIcon(Graphics g, Point at, Color back) { DrawBox(g, at, back, false); }

        /// <summary>A section's title bar with its text and a marker that the section is open (collapse) or closed (expand).</summary>
        public static void DrawCollapseTitleBar(Graphics g, Rectangle bounds, string text, Font font, bool enabled) { DrawTitleBar(g, bounds, text, font, enabled, false); }
        /// <summary>
        /// Draws the plus marker.
        /// </summary>
        public static void DrawExpandTitleBar(Graphics g, Rectangle bounds, string text, Font font, bool enabled) { DrawTitleBar(g, bounds, text, font, enabled, true); }

        /// <summary>
        /// Fills the bar, then draws an 8 px box 4 px from the left edge and centred vertically.
        /// For a bar 20 px high at top 0, the box top is (20 - 8) / 2 = 6. The text starts 16 px in
        /// and is grey when the bar is not enabled.
        /// </summary>
        static void DrawTitleBar(Graphics g, Rectangle bounds, string text, Font font, bool enabled, bool plus)
        {
            g.FillRectangle(SystemBrushes.Control, bounds);
            DrawBox(g, new Point(bounds.Left + 4, bounds.Top + (bounds.Height - 8) / 2), SystemColors.Window, plus);
            TextRenderer.DrawText(g, text, font, new Rectangle(bounds.Left + 16, bounds.Top, bounds.Width - 16, bounds.Height),
                enabled ? SystemColors.ControlText : SystemColors.GrayText, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
        }

        /// <summary>
        /// The box spans 8 px from at. Example at (10,10): the horizontal stroke runs from (12,14)
        /// to (16,14), and for a plus the vertical stroke runs from (14,12) to (14,16).
        /// </summary>
        static void DrawBox(Graphics g, Point at, Color back, bool plus)
        {
            Rectangle r = new Rectangle(at.X, at.Y, 8, 8);
            using (Brush b = new SolidBrush(back)) g.FillRectangle(b, r);
            g.DrawRectangle(Pens.Gray, r);
            g.DrawLine(Pens.Black, r.Left + 2, r.Top + 4, r.Right - 2, r.Top + 4);
            if (plus) g.DrawLine(Pens.Black, r.Left + 4, r.Top + 2, r.Left + 4, r.Bottom - 2);
        }
    }

    /// <summary>
    /// The property tree: a grid with a name and a value column, one row per node below the (hidden) root; a row is
    /// visible when all the node's ancestors are expanded. Values are edited in the value column; the handler gives the
    /// editing control, checks and parses the value.
    /// </summary>
    public class PropertyTreeView : UserControl
    {
        /// <summary>
        /// The view owns the grid; all rows and edits go through it.
        /// </summary>
        readonly CustomDataGridView _grid;
        /// <summary>
        /// The hidden root; only its descendants get rows.
        /// </summary>
        PropertyTreeNode _rootNode;
        protected Image _warningIcon = SystemIcons.Warning.ToBitmap();

        public event PropertyTreeViewNodeOverviewContentNeededEventHandler NodeOverviewContentNeeded;
        public event EventHandler EditCommitted;
        public event EventHandler CurrentNodeCellChanged;
        public event DataGridViewCellValueEventHandler NodeValueChanged;
        public event PropertyTreeNodeEventHandler AfterAdd;
        public event PropertyTreeNodeEventHandler AfterRemove;
        public event DataGridViewCellEventHandler NodeCellClick;

        public PropertyTreeView()
        {
            _grid = new CustomDataGridView();
            _grid.Dock = DockStyle.Fill;
            _grid.AllowUserToAddRows = false;
            _grid.AllowUserToDeleteRows = false;
            _grid.RowHeadersVisible = false;
            _grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            // Lets grid rows be cast to PropertyTreeViewRow to reach their node.
            _grid.RowTemplate = new PropertyTreeViewRow();
            // The name column is never edited; AddRows writes the indentation into its text.
            _grid.Columns.Add(new DataGridViewTextBoxColumn { Name = "Name", ReadOnly = true });
            // The value column's cells ask the handler for their editor type.
            _grid.Columns.Add(new DataGridViewTextBoxColumn { Name = "Value", CellTemplate = new PropertyTreeViewCell() });
            // The overridable hook runs before the public event, here and for the current-cell
            // change.
            _grid.CellClick += (s, e) => { OnNodeCellClick(s, e); if (NodeCellClick != null) NodeCellClick(this, e); };
            _grid.CellDoubleClick += (s, e) => OnNodeCellDoubleClick(s, e);
            _grid.CellMouseMove += (s, e) => OnNodeCellMouseMove(s, e);
            _grid.CellToolTipTextNeeded += (s, e) => OnNodeCellToolTipNeeded(s, e);
            _grid.RowPrePaint += (s, e) => OnNodeRowPrePainting(s, e);
            _grid.CellPainting += (s, e) => OnNodeCellPainting(s, e);
            _grid.CurrentCellChanged += (s, e) => { OnCurrentNodeCellChanged(s, e); if (CurrentNodeCellChanged != null) CurrentNodeCellChanged(this, e); };
            _grid.EditingControlShowing += (s, e) =>
            {
                PropertyTreeNode node = CurrentNode;
                // The cell's formatted value at the moment editing starts is what the handler
                // receives as the initial value.
                if (node != null) OnInitializeEditingControl(this, new PropertyTreeViewInitializeEditingControlEventArgs(e.Control, node, _grid.CurrentCell.FormattedValue, e.CellStyle));
            };
            _grid.CellValidating += Grid_CellValidating;
            _grid.CellEndEdit += Grid_CellEndEdit;
            ContextMenu = new ContextMenuStrip();
            Controls.Add(_grid);
            // The root is bound to this view and expanded, so its children appear as the
            // first-level rows.
            RootNode = new PropertyTreeNode(this);
        }

        public DataGridView DataGridView { get { return _grid; } }
        /// <summary>
        /// Hides the inherited ContextMenu member and reads and writes the grid's ContextMenuStrip
        /// instead.
        /// </summary>
        public new ContextMenuStrip ContextMenu { get { return _grid.ContextMenuStrip; } set { _grid.ContextMenuStrip = value; } }
        public IPropertyTreeViewHandler Handler { get; set; }
        public bool ShowGridLines { get; set; }
        public bool ShowLines { get; set; } = true;
        public bool ShowPlusMinus { get; set; } = true;
        public bool ColumnHeadersVisible { get { return _grid.ColumnHeadersVisible; } set { _grid.ColumnHeadersVisible = value; } }
        /// <summary>
        /// Used by GetNodeIndent: with 16, a level 0 node is indented 16 px and a level 2 node 48
        /// px.
        /// </summary>
        public int NodeIndent { get; set; } = 16;

        /// <summary>The (hidden) root; its children are the first level rows.</summary>
        public PropertyTreeNode RootNode
        {
            get { return _rootNode; }
            set
            {
                _rootNode = value;
                // Expanding the root is what makes its children visible rows. The RefreshRows call
                // after it also clears the grid when the root is set to null.
                if (_rootNode != null) { _rootNode.PropertyTreeView = this; _rootNode.Expand(); }
                RefreshRows();
            }
        }

        /// <summary>
        /// Null when there is no root.
        /// </summary>
        public PropertyTreeNodeCollection Nodes { get { return _rootNode == null ? null : _rootNode.Nodes; } }

        public void Expand() { if (_rootNode != null) _rootNode.ExpandAll(); }
        /// <summary>
        /// Collapsing the whole tree also collapses the root; expanding it again keeps the
        /// first-level rows visible.
        /// </summary>
        public void Collapse() { if (_rootNode != null) { _rootNode.CollapseAll(); _rootNode.Expand(); } }

        /// <summary>The node of the current row.</summary>
        public PropertyTreeNode CurrentNode
        {
            get { return _grid.CurrentCell == null ? null : GetPropertyTreeNode(_grid.CurrentCell.RowIndex); }
        }

        /// <summary>
        /// Returns null for an index out of range, such as -1 for a header cell.
        /// </summary>
        public PropertyTreeNode GetPropertyTreeNode(int rowIndex)
        {
            return rowIndex >= 0 && rowIndex < _grid.Rows.Count ? ((PropertyTreeViewRow)_grid.Rows[rowIndex]).Node : null;
        }

        /// <summary>
        /// A linear search over the rows. AddRows gives every node below the root a row, hidden or
        /// not, so -1 comes back only for the root or a node outside this tree.
        /// </summary>
        internal int RowIndexOf(PropertyTreeNode node)
        {
            for (int i = 0; i < _grid.Rows.Count; i++)
                if (((PropertyTreeViewRow)_grid.Rows[i]).Node == node) return i;
            return -1;
        }

        /// <summary>Builds the rows again from the nodes.</summary>
        public void RefreshRows()
        {
            // Row indices and the current cell held from before this call no longer apply
            // afterwards.
            _grid.Rows.Clear();
            if (_rootNode != null)
                foreach (PropertyTreeNode child in _rootNode.Nodes) AddRows(child, _rootNode.IsExpanded);
        }

        /// <summary>
        /// Adds rows depth-first, parent before children, so row order follows tree order. The name
        /// text is indented two spaces per level: level 0 gets none, level 2 gets four. A row is
        /// visible only when every ancestor was expanded (shown) and the node is Visible.
        /// </summary>
        void AddRows(PropertyTreeNode node, bool shown)
        {
            PropertyTreeViewRow row = new PropertyTreeViewRow { Node = node };
            row.CreateCells(_grid, new string(' ', 2 * node.Level) + node.DisplayName, node.Value);
            _grid.Rows.Add(row);
            row.Visible = shown && node.Visible;
            // A node with children, or a read-only node, cannot be edited in the value column.
            row.Cells[1].ReadOnly = node.ReadOnly || node.Nodes.Count > 0;
            foreach (PropertyTreeNode child in node.Nodes) AddRows(child, shown && node.IsExpanded);
        }

        /// <summary>Checks an edited value through the handler; a refused value keeps the cell in edit.</summary>
        void Grid_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            PropertyTreeNode node = GetPropertyTreeNode(e.RowIndex);
            // Acts only on the value column while it is actually being edited, because the grid
            // also validates when the current cell just moves.
            if (node == null || e.ColumnIndex != 1 || !_grid.IsCurrentCellInEditMode) return;
            DataGridViewCustomEditingControl custom = _grid.EditingControl as DataGridViewCustomEditingControl;
            // A custom editor's result is kept for CellEndEdit only when it changed; otherwise the
            // field is null and the text path runs.
            _customValue = custom != null && custom.EditingControlValueChanged ? custom.Value : null;
            // The handler checks the custom editor's built value, or else the typed text. A
            // refusal cancels validation, which keeps the cell in edit, so CellEndEdit does not
            // run.
            if (Handler != null && !Handler.Validate(node, custom != null ? (object)custom.Value : e.FormattedValue)) e.Cancel = true;
        }

        /// <summary>
        /// Hands the custom editor's result from CellValidating to CellEndEdit; null selects the
        /// plain-text path.
        /// </summary>
        DataGridViewCustomEditingValue _customValue;

        void Grid_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            PropertyTreeNode node = GetPropertyTreeNode(e.RowIndex);
            if (node == null || e.ColumnIndex != 1) return;
            if (_customValue != null)
            {
                // A custom editor's result replaces the node's element; the cell shows its text.
                DataGridViewCustomEditingValue value = _customValue;
                // Cleared before use, so a later edit without a changed custom value takes the
                // text path.
                _customValue = null;
                // Only the node's Data changes on this path; node.Value is not set.
                // NodeValueChanged carries the whole custom value object rather than a string.
                node.Data = value.EditValue;
                _grid.Rows[e.RowIndex].Cells[1].Value = value.DisplayValue;
                if (NodeValueChanged != null) NodeValueChanged(this, new DataGridViewCellValueEventArgs(1, e.RowIndex) { Value = value });
                if (EditCommitted != null) EditCommitted(this, EventArgs.Empty);
                return;
            }
            // The grid has already written the parsed value to the cell. A null cell value commits
            // as an empty string, and the events fire even when the text did not change.
            object v = _grid.Rows[e.RowIndex].Cells[1].Value;
            SetValue(node, e.RowIndex, v == null ? string.Empty : v.ToString());
        }

        /// <summary>Sets a node's value as an edit in its cell would (checked by the handler first).</summary>
        public bool CommitValue(PropertyTreeNode node, string value)
        {
            // A refused value returns false and leaves the node, the cell and the events
            // untouched.
            if (Handler != null && !Handler.Validate(node, value)) return false;
            int row = RowIndexOf(node);
            // For a node with no row, row is -1; NodeValueChanged then carries row -1, and no cell
            // is written.
            SetValue(node, row, value);
            if (row >= 0) _grid.Rows[row].Cells[1].Value = node.Value;
            return true;
        }

        /// <summary>
        /// The node is updated before the events, so their handlers read the new value.
        /// </summary>
        void SetValue(PropertyTreeNode node, int row, string value)
        {
            node.Value = value;
            if (NodeValueChanged != null) NodeValueChanged(this, new DataGridViewCellValueEventArgs(1, row) { Value = value });
            if (EditCommitted != null) EditCommitted(this, EventArgs.Empty);
        }

        public string GetNodeOverviewContent(PropertyTreeNode node)
        {
            PropertyTreeViewNodeOverviewContentNeededEventArgs args = new PropertyTreeViewNodeOverviewContentNeededEventArgs(node);
            // All subscribers share the same args, so each sees the Content left by the previous
            // one and the last one to set it wins; with no subscribers, the result is null.
            if (NodeOverviewContentNeeded != null) NodeOverviewContentNeeded(this, args);
            return args.Content;
        }

        internal void RaiseBeforeAdd(PropertyTreeNodeEventArgs e) { OnBeforeAdd(this, e); }
        /// <summary>
        /// The rows are rebuilt before the public AfterAdd and AfterRemove events, so their
        /// handlers already see the new rows, for example a valid RowIndex for the added node.
        /// </summary>
        internal void RaiseAfterAdd(PropertyTreeNodeEventArgs e) { OnAfterAdd(this, e); RefreshRows(); if (AfterAdd != null) AfterAdd(this, e); }
        internal void RaiseBeforeRemove(PropertyTreeNodeEventArgs e) { OnBeforeRemove(this, e); }
        internal void RaiseAfterRemove(PropertyTreeNodeEventArgs e) { OnAfterRemove(this, e); RefreshRows(); if (AfterRemove != null) AfterRemove(this, e); }

        protected virtual void OnBeforeAdd(object sender, PropertyTreeNodeEventArgs e) { }
        protected virtual void OnAfterAdd(object sender, PropertyTreeNodeEventArgs e) { }
        protected virtual void OnBeforeRemove(object sender, PropertyTreeNodeEventArgs e) { }
        protected virtual void OnAfterRemove(object sender, PropertyTreeNodeEventArgs e) { }
        protected virtual void OnInitializeEditingControl(object sender, PropertyTreeViewInitializeEditingControlEventArgs e)
        {
            // An override that does not call this method skips the handler's initialisation of the
            // editor.
            if (Handler != null) Handler.InitializeEditingControl(e.EditingControl, e.Node, e.InitialFormattedValue, e.CellStyle);
        }
        protected virtual void OnCurrentNodeCellChanged(object sender, EventArgs e) { }
        protected virtual void OnNodeCellToolTipNeeded(object sender, DataGridViewCellToolTipTextNeededEventArgs e) { }
        protected virtual void OnNodeCellClick(object sender, DataGridViewCellEventArgs e) { }
        protected virtual void OnNodeCellDoubleClick(object sender, DataGridViewCellEventArgs e) { }
        protected virtual void OnNodeCellMouseMove(object sender, DataGridViewCellMouseEventArgs e) { }
        protected virtual void OnNodeRowPrePainting(object sender, DataGridViewRowPrePaintEventArgs e) { }
        protected virtual void OnNodeCellPainting(object sender, DataGridViewCellPaintingEventArgs e) { }
        /// <summary>
        /// One indent step per level plus one. Example with NodeIndent 16: level 0 gives 16 px and
        /// level 1 gives 32 px.
        /// </summary>
        protected virtual int GetNodeIndent(PropertyTreeNode node) { return (node.Level + 1) * NodeIndent; }

        /// <summary>
        /// Adds a vertical stroke through the centre of the minus sign. For r = (0,0,8,8), the
        /// horizontal stroke runs from (2,4) to (6,4) and the vertical one from (4,2) to (4,6).
        /// </summary>
        protected void DrawPlus(Graphics g, Pen pen, Rectangle r) { DrawMinus(g, pen, r); g.DrawLine(pen, r.Left + r.Width / 2, r.Top + 2, r.Left + r.Width / 2, r.Bottom - 2); }
        protected void DrawMinus(Graphics g, Pen pen, Rectangle r) { g.DrawRectangle(pen, r); g.DrawLine(pen, r.Left + 2, r.Top + r.Height / 2, r.Right - 2, r.Top + r.Height / 2); }
    }
}
