/*
 * Shows XML metadata as a grouped property grid: a DataGridView-based tree whose level-0 nodes are
 * drawn as title bars, collection and container nodes as shaded bands, and field nodes as
 * name/value rows, all painted by hand in the row pre-paint and cell-paint overrides. Painting
 * also records hit areas on each node, namely tool-button bounds and warning-icon bounds, which
 * the click and mouse-move handlers later hit-test, so those areas only respond once a row has
 * been drawn. Mouse movement drives two tooltips: an error tooltip over a warning icon, and a
 * delayed overview tooltip whose text comes from NodeOverviewContentNeeded when the one-shot timer
 * fires. Tab, Shift+Tab, clicks and a context menu move editing between rows, toggle expansion and
 * open an attribute editor for nodes whose schema element has attributes.
 */
namespace Autodesk.Map.Metadata
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;
    using System.Xml.Schema;
    using Autodesk.Map.Metadata.Common.UI;
    using Autodesk.Map.Metadata.Common.Xml;

    /// <summary>
    /// Specialises PropertyTreeView for metadata nodes by overriding its painting, click,
    /// mouse-move and editing hooks, and by adding keyboard navigation, a context menu and hover
    /// tooltips on top of the inherited grid.
    /// </summary>
    public class MetadataPropertyTreeView : PropertyTreeView
    {
        /// <summary>
        /// Row that was current before the latest current-cell change, or -1 before the first
        /// change; OnCurrentNodeCellChanged repaints it and its title row so the old group loses
        /// its highlight.
        /// </summary>
        private int _oldRowIndex = -1;
        private Color _selectionGridColor = Color.Black;
        /// <summary>
        /// Fill used in column 0 for nodes whose IsHighlight is set, but only while the row is not
        /// selected; cyan unless changed through HighLightColor.
        /// </summary>
        private Color _highLightColor = Color.Cyan;
        private ToolTip _errorToolTip;
        /// <summary>
        /// True while the error tooltip is showing; OnNodeCellMouseMove uses it so the tooltip is
        /// shown once per hover, and so the overview tooltip stays hidden meanwhile.
        /// </summary>
        private bool _errorShow;
        private XmlService _xmlService;
        private ToolTip _tooltipContent;
        /// <summary>
        /// Row the overview timer was last armed for. That row is not re-armed until MouseLeave
        /// resets this to -1 or another row gets armed.
        /// </summary>
        private int _oldToolTipRowIndex = -1;
        /// <summary>
        /// Container that owns _contentTimer, so Dispose releases the timer along with it.
        /// </summary>
        private IContainer components = null;
        /// <summary>
        /// One-shot delay between the pointer settling on a row and the overview request; its 1000
        /// ms interval is set in InitializeComponent.
        /// </summary>
        private Timer _contentTimer;

        /// <summary>
        /// Service used by the context menu to ask which schema attributes a node's schema element
        /// has.
        /// </summary>
        public XmlService XmlService
        {
            get
            {
                return this._xmlService;
            }
        }

        public Color HighLightColor
        {
            get
            {
                return _highLightColor;
            }
            set
            {
                _highLightColor = value;
            }
        }

        /// <summary>
        /// Builds the grid in full-row selection mode, wires Tab and Shift+Tab from the custom
        /// grid, sets up both tooltips, installs an empty root node and adds three context-menu
        /// entries. InitializeComponent has to run first because it creates _contentTimer, which
        /// the MouseLeave handler uses.
        /// </summary>
        public MetadataPropertyTreeView(XmlService xmlService)
        {
            InitializeComponent();
            // With full-row selection, SelectedRows[0] is the current row, and the Tab handlers
            // start their search from it.
            DataGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            DataGridView.BackgroundColor = SystemColors.Window;
            ((CustomDataGridView)(object)this.DataGridView).ProcessTabKey += new KeyEventHandler(MetadataPropertyTreeView_ProcessTabKey);
            ((CustomDataGridView)(object)this.DataGridView).ProcessShiftTabKey += new KeyEventHandler(MetadataPropertyTreeView_ProcessShiftTabKey);
            // Kept for XmlService, which ContextMenu_Opening queries on every menu open.
            _xmlService = xmlService;
            _tooltipContent = new ToolTip();
            // The row's overview goes when the pointer leaves the tree (as it does when the tree's tab or window goes away under it).
            DataGridView.MouseLeave += (s, e) => { _contentTimer.Enabled = false; _oldToolTipRowIndex = -1; _tooltipContent.Hide(this); };
            // Error tooltip settings: shown for up to 5 s after a 1 s delay, with a 0.5 s reshow
            // delay, and ShowAlways lets it appear even when the form is not active.
            _errorToolTip = new ToolTip();
            this._errorToolTip.AutoPopDelay = 5000;
            this._errorToolTip.InitialDelay = 1000;
            this._errorToolTip.ReshowDelay = 500;
            this._errorToolTip.ShowAlways = true;
            // The tree starts with an empty root node bound to this view; metadata nodes are added
            // beneath it.
            PropertyTreeNode rootNode = new PropertyTreeNode(this);
            base.RootNode = rootNode;
            // Each entry is looked up again by Name in ContextMenu_Opening and
            // ContextMenu_ItemClicked, so these names must match the strings checked there.
            ToolStripItem menuItem = new ToolStripMenuItem();
            menuItem.Image = (Image)MetadataRes.edit_attribute.ToBitmap();
            menuItem.Name = "EditAttribute";
            menuItem.Text = ResourceMgr.Instance.GetString("ContextMenu_EditAttribute");
            menuItem.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText;

            ToolStripItem menuItem1 = new ToolStripMenuItem();
            menuItem1.Image = (Image)MetadataRes.expand_all.ToBitmap();
            menuItem1.Name = "ExpandAll";
            menuItem1.Text = ResourceMgr.Instance.GetString("ContextMenu_ExpandAll");
            menuItem1.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText;

            ToolStripItem menuItem2 = new ToolStripMenuItem();
            menuItem2.Image = (Image)MetadataRes.collapse_all.ToBitmap();
            menuItem2.Name = "CollapseAll";
            menuItem2.Text = ResourceMgr.Instance.GetString("ContextMenu_CollapseAll");
            menuItem2.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText;

            // Order of Add sets menu order: Edit Attribute, then Expand All, then Collapse All.
            ContextMenu.Items.Add(menuItem);
            ContextMenu.Items.Add(menuItem1);
            ContextMenu.Items.Add(menuItem2);
            // ItemClicked dispatches on the item name, and Opening decides before each show
            // whether Edit Attribute appears.
            ContextMenu.ItemClicked += new ToolStripItemClickedEventHandler(ContextMenu_ItemClicked);
            ContextMenu.Opening += new CancelEventHandler(ContextMenu_Opening);
        }

        /// <summary>
        /// Runs every time the menu opens. It hides Edit Attribute and clears its node, then shows
        /// it again only when the row under the pointer holds a metadata node whose schema element
        /// has at least one attribute. The node is stored in the item's Tag so
        /// ContextMenu_ItemClicked can act on it.
        /// </summary>
        private void ContextMenu_Opening(object sender, CancelEventArgs e)
        {
            // Reset first, so a node from an earlier opening never carries over to a click outside
            // any row.
            ContextMenu.Items["EditAttribute"].Visible = false;
            ContextMenu.Items["EditAttribute"].Tag = null;

            DataGridView view = DataGridView;
            // The pointer position is read when the menu opens, so the row it reports is the one
            // the user right-clicked.
            Point p = view.PointToClient(Cursor.Position);
            DataGridView.HitTestInfo hit = view.HitTest(p.X, p.Y);
            if (hit.RowIndex > -1)
            {
                MetadataPropertyTreeNode node = ((PropertyTreeViewRow)view.Rows[hit.RowIndex]).Node as MetadataPropertyTreeNode;
                if (node != null)
                {
                    // A node with zero schema attributes has nothing to edit, so the item stays
                    // hidden for it.
                    IList<XmlSchemaAttribute> schemaAttributes = this.XmlService.GetSchemaAttributes(node.NodeSchemaElement);
                    if (schemaAttributes.Count > 0)
                    {
                        ContextMenu.Items["EditAttribute"].Visible = true;
                        ContextMenu.Items["EditAttribute"].Tag = node;
                    }
                }
            }

        }

        /// <summary>
        /// Dispatches on the clicked item's Name: Edit Attribute opens a modal editor for the node
        /// held in Tag, while the other two expand or collapse the whole tree.
        /// </summary>
        private void ContextMenu_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            if (e.ClickedItem.Name.Equals("EditAttribute"))
            {
                // The Tag was set by ContextMenu_Opening; if it is not a metadata node, the click
                // does nothing.
                MetadataPropertyTreeNode node = e.ClickedItem.Tag as MetadataPropertyTreeNode;
                if (node != null)
                {
                    ContextMenu.Close(); // before the dialog: after it the menu stayed open over the tree
                    MetadataAttributeEditor attributeEditor = new MetadataAttributeEditor(node);
                    attributeEditor.ShowDialog();
                }
            }
            else if (e.ClickedItem.Name.Equals("ExpandAll"))
            {
                // Expand and Collapse are called on the view itself, so they act on every node in
                // the tree and not only on the row under the pointer.
                this.Expand();
            }
            else if (e.ClickedItem.Name.Equals("CollapseAll"))
            {
                this.Collapse();
            }
        }

        /// <summary>
        /// Shift+Tab moves editing to the nearest visible, non-read-only row above the selected
        /// one. e.Handled is always set, so the grid's own tab handling never runs, even when no
        /// such row exists and the selection stays put.
        /// </summary>
        private void MetadataPropertyTreeView_ProcessShiftTabKey(object sender, KeyEventArgs e)
        {
            if (DataGridView.SelectedRows.Count > 0)
            {
                // With rows 2 and 4 editable and row 3 read-only, Shift+Tab from row 5 lands on
                // row 4; pressing it again from row 4 skips row 3 and lands on row 2.
                int rowIndex = this.GetPreviousEditableRowIndex(DataGridView.SelectedRows[0].Index);
                if (rowIndex != -1)
                {
                    EditRow(rowIndex);
                }
            }
            e.Handled = true;
        }

        /// <summary>
        /// Tab counterpart of the Shift+Tab handler: it searches downward for the next visible,
        /// non-read-only row and starts editing its value column. Past the last editable row it
        /// does nothing.
        /// </summary>
        private void MetadataPropertyTreeView_ProcessTabKey(object sender, KeyEventArgs e)
        {
            if (DataGridView.SelectedRows.Count > 0)
            {
                int rowIndex = this.GetNextEditableRowIndex(DataGridView.SelectedRows[0].Index);
                if (rowIndex != -1)
                {
                    EditRow(rowIndex);
                }
            }
            e.Handled = true;
        }

        /// <summary>
        /// Left empty, so this view runs nothing of its own before a node is added.
        /// </summary>
        protected override void OnBeforeAdd(object sender, PropertyTreeNodeEventArgs e)
        {
        }

        /// <summary>
        /// For enumeration nodes, fills the combo-box editor with the allowed values before the
        /// base class finishes setting up the editor. The allowed values come from the descriptor's
        /// DefaultValue, read as a comma-separated list.
        /// </summary>
        protected override void OnInitializeEditingControl(object sender, PropertyTreeViewInitializeEditingControlEventArgs e)
        {
            MetadataPropertyTreeNode node = e.Node as MetadataPropertyTreeNode;
            if (node != null && node.DataType == PropertyTreeNodeDataType.Enumeration)
            {
                DataGridViewComboBoxEditingControl comboBox = (DataGridViewComboBoxEditingControl)(object)e.EditingControl;
                comboBox.Items.Clear();
                // For example, "low,medium,high" gives three items; the parts are not trimmed, so
                // "low, medium" gives "low" and " medium".
                string defaultValue = node.Descriptor.DefaultValue;
                string[] items = defaultValue.Split(new char[] { ',' });
                comboBox.Items.AddRange(items);
                // Items are added first so that setting Text to the node's current value can match
                // one of them.
                comboBox.Text = node.Value;
            }

            // The base call comes last, so it sees the combo box already filled.
            base.OnInitializeEditingControl(sender, e);
        }

        /// <summary>
        /// Repaints the title rows whose highlight depends on the current row. OnNodeRowPrePainting
        /// colours a title bar ActiveCaption when the current row lies inside its group, so both
        /// the group being left and the group being entered must redraw.
        /// </summary>
        protected override void OnCurrentNodeCellChanged(object sender, EventArgs e)
        {
            PropertyTreeNode node = null;
            // Old row: repaint it directly if it is a title row; otherwise walk upward to the
            // nearest level-0 row and repaint both that title row and the old row.
            if (_oldRowIndex != -1)
            {
                node = GetPropertyTreeNode(_oldRowIndex);
                if (node != null)
                {
                    if (node.Level == 0)
                    {
                        DataGridView.InvalidateRow(_oldRowIndex);
                    }
                    else
                    {
                        // For example, when the current row moves from 5 (under a title at row 2)
                        // to 9 (under a title at row 7), rows 2 and 5 are repainted here and row 7
                        // below.
                        for (int i = _oldRowIndex; i > -1; i--)
                        {
                            PropertyTreeNode prevNode = GetPropertyTreeNode(i);
                            if (prevNode.Level == 0)
                            {
                                DataGridView.InvalidateRow(i);
                                DataGridView.InvalidateRow(_oldRowIndex);
                                break;
                            }
                        }
                    }
                }
            }

            // Remember the new current row now, so the next change can clear its highlight.
            _oldRowIndex = DataGridView.CurrentCellAddress.Y;
            node = GetPropertyTreeNode(_oldRowIndex);
            if (node != null)
            {
                if (node.Level == 0)
                {
                    DataGridView.InvalidateRow(_oldRowIndex);
                }
                else
                {
                    // For a new row below level 0, only its title row is repainted, because the
                    // row itself is redrawn by the grid's own selection change.
                    for (int i = _oldRowIndex; i > -1; i--)
                    {
                        PropertyTreeNode prevNode = GetPropertyTreeNode(i);
                        if (prevNode.Level == 0)
                        {
                            DataGridView.InvalidateRow(i);
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Supplies the descriptor's tooltip text for the name column (column 0) of metadata nodes.
        /// Other columns and other node types keep the default tooltip.
        /// </summary>
        protected override void OnNodeCellToolTipNeeded(object sender, DataGridViewCellToolTipTextNeededEventArgs e)
        {
            MetadataBasePropertyTreeNode node = GetPropertyTreeNode(e.RowIndex) as MetadataBasePropertyTreeNode;
            if (node != null && e.ColumnIndex == 0)
            {
                e.ToolTipText = node.Descriptor.ToolTip;
            }
        }

        /// <summary>
        /// Handles a single click in three ways, in this order: a hit on a drawn tool button runs
        /// that button; a click on a title row toggles it only inside its expand icon area;
        /// otherwise column 0 toggles on the plus/minus box and other columns start editing. A
        /// title row always returns early, so it never enters editing.
        /// </summary>
        protected override void OnNodeCellClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex >= 0)
            {
                PropertyTreeNode node = this.GetPropertyTreeNode(e.RowIndex);
                // Tool buttons are not checked on the row being edited, so clicks in the active
                // editor reach the editor and not a glyph underneath it.
                if (this.DataGridView.EditingControl == null || e.RowIndex != ((IDataGridViewEditingControl)this.DataGridView.EditingControl).EditingControlRowIndex)
                {
                    IList<IMenuStripItem> clidks = node.ToolButtons;
                    if (clidks != null)
                    {
                        foreach (IMenuStripItem item in clidks)
                        {
                            // Button Bounds were set by DrawToolButtons during the last paint, so
                            // only buttons that have been drawn can be hit.
                            if (item.Bounds.Contains(DataGridView.PointToClient(Control.MousePosition)))
                            {
                                item.Click(new MenuStripItemClickedEventArgs(node));
                                return;
                            }
                        }
                    }
                }

                // Title rows toggle only when the click falls in a 12×12 square near the right end
                // of the row, where the pre-paint draws the expand/collapse icon.
                if (node.Level == 0)
                {
                    this.DataGridView.SuspendLayout();
                    Point mousePosition = this.DataGridView.PointToClient(Control.MousePosition);
                    Rectangle bounds = this.DataGridView.GetRowDisplayRectangle(e.RowIndex, false);

                    // For a row displayed at X=0, Y=40 and 300 wide, the hit square is (280, 50,
                    // 12, 12).
                    Rectangle hoverRect = new Rectangle(bounds.X + bounds.Width - 20, bounds.Y + 5 + 5, 12, 12);
                    if (hoverRect.Contains(mousePosition))
                    {
                        if (node.IsExpanded)
                        {
                            node.Collapse();
                        }
                        else
                        {
                            node.Expand();
                        }
                    }

                    this.DataGridView.ResumeLayout(true);
                    // Returning here keeps title rows out of the plus/minus and editing branch
                    // below.
                    return;
                }
            }

            if (e.RowIndex >= 0)
            {
                PropertyTreeNode node = GetPropertyTreeNode(e.RowIndex);
                if (node != null)
                {
                    // In the name column the click toggles only on the 8×8 box that
                    // DrawPropertyCell draws: the cell's X plus 10 for the band inset plus 3,
                    // shifted by the node indent.
                    if (e.ColumnIndex == 0)
                    {
                        this.DataGridView.SuspendLayout();
                        Point mousePosition = this.DataGridView.PointToClient(Control.MousePosition);
                        Rectangle bounds = this.DataGridView.GetCellDisplayRectangle(0, e.RowIndex, false);

                        // With the cell at X=0, a level-3 node and NodeIndent 16, the indent is 32
                        // and the box is (45, Y+6, 8, 8).
                        Rectangle hoverRect = new Rectangle(bounds.X + 13 + GetNodeIndent(node), bounds.Y + 6, 8, 8);
                        if (hoverRect.Contains(mousePosition))
                        {
                            if (node.IsExpanded)
                            {
                                node.Collapse();
                            }
                            else
                            {
                                node.Expand();
                            }
                        }

                        this.DataGridView.ResumeLayout(true);
                    }
                    else if (!node.ReadOnly)
                    {
                        // A click anywhere else on an editable row moves the current cell to the
                        // value column (column 1) and opens its editor with the text selected.
                        DataGridView.CurrentCell = DataGridView[1, e.RowIndex];
                        DataGridView.BeginEdit(true);
                    }
                }
            }
        }

        /// <summary>
        /// A double-click first gives tool buttons the same chance as a single click. Otherwise it
        /// toggles the whole subtree of the row's node, on any column and at any level, using
        /// ExpandAll or CollapseAll instead of the single-level toggle.
        /// </summary>
        protected override void OnNodeCellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex >= 0)
            {
                PropertyTreeNode node = this.GetPropertyTreeNode(e.RowIndex);
                if (this.DataGridView.EditingControl == null || e.RowIndex != ((IDataGridViewEditingControl)this.DataGridView.EditingControl).EditingControlRowIndex)
                {
                    IList<IMenuStripItem> clidks = node.ToolButtons;
                    if (clidks != null)
                    {
                        foreach (IMenuStripItem item in clidks)
                        {
                            if (item.Bounds.Contains(DataGridView.PointToClient(Control.MousePosition)))
                            {
                                item.Click(new MenuStripItemClickedEventArgs(node));
                                return;
                            }
                        }
                    }
                }

                // The choice between collapsing and expanding depends only on the node's own
                // state; the state of its descendants plays no part.
                if (node.IsExpanded)
                {
                    node.CollapseAll();
                }
                else
                {
                    node.ExpandAll();
                }
            }
        }

        /// <summary>
        /// Tracks the pointer over a row to keep tool-button hover glyphs current, to show or hide
        /// the error tooltip over a warning icon, and to arm the delayed overview tooltip.
        /// </summary>
        protected override void OnNodeCellMouseMove(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.RowIndex < 0)
            {
                return;
            }

            PropertyTreeNode node = this.GetPropertyTreeNode(e.RowIndex);
            IList<IMenuStripItem> buttons = node.ToolButtons;
            if (buttons != null)
            {
                foreach (IMenuStripItem button in buttons)
                {
                    // Owner is set before the hover check so the button can refer to the grid when
                    // it is asked to draw.
                    button.Owner = DataGridView;
                    // Only a button whose hover state changes is invalidated, so moving within one
                    // button does not cause repeated repaints.
                    if (button.Bounds.Contains(DataGridView.PointToClient(Control.MousePosition)))
                    {
                        button.IsMouseOver = true;
                        DataGridView.Invalidate(button.Bounds);
                    }
                    else if (button.IsMouseOver)
                    {
                        button.IsMouseOver = false;
                        DataGridView.Invalidate(button.Bounds);
                    }
                }
            }

            // Error tooltips apply only to invalid nodes; ErrorsBounds was recorded when
            // DrawWarningIcon placed the icon.
            if (!node.Valid)
            {
                // A collection node that is invalid but not overflowing returns here, so it gets
                // neither the error tooltip nor the overview tooltip.
                if (node is MetadataCollectionBasePropertyTreeNode && !((MetadataCollectionBasePropertyTreeNode)node).IsOverflow)
                {
                    return;
                }

                if (node.ErrorsBounds.Contains(DataGridView.PointToClient(Control.MousePosition)))
                {
                    if (!this._errorShow)
                    {
                        this._errorShow = true;
                        // The tooltip is placed 5 px right of and 50 px below the pointer, in form
                        // coordinates, and closes itself after 5000 ms.
                        this._errorToolTip.Show(node.ErrorMessage, this.FindForm(), this.FindForm().PointToClient(new Point(Control.MousePosition.X + 5, Control.MousePosition.Y + 50)), 5000);
                    }
                }
                else
                {
                    if (this._errorShow)
                    {
                        this._errorToolTip.Hide(this.FindForm());
                        this._errorShow = false;
                    }
                }
            }

            // While an error tooltip is up, the overview tooltip is kept hidden so the two never
            // overlap.
            if (!_errorShow)
            {
                // The timer is armed only once per row, on the first move that meets the
                // conditions below.
                if (e.RowIndex != _oldToolTipRowIndex && e.RowIndex > -1)
                {
                    Rectangle rowdisplayRectangle = DataGridView.GetRowDisplayRectangle(e.RowIndex, false);
                    rowdisplayRectangle = DataGridView.RectangleToScreen(rowdisplayRectangle);
                    Rectangle rect = rowdisplayRectangle;
                    // The row's screen rectangle is shrunk by 3 px on each side. For example,
                    // (100, 200, 300, 22) becomes (103, 203, 294, 16), so a pointer on the row's
                    // edge does not arm the timer.
                    rect.Inflate(-3, -3);
                    if (rect.Contains(Cursor.Position))
                    {
                        // Selected rows never get an overview tooltip.
                        if ((DataGridView.Rows[e.RowIndex].State & DataGridViewElementStates.Selected) == 0)
                        {
                            _oldToolTipRowIndex = e.RowIndex;
                            _contentTimer.Enabled = true;
                        }
                    }
                    else
                    {
                        // A pointer in the 3-px border of the row hides any overview that is
                        // showing, without arming a new one.
                        if (rowdisplayRectangle.Contains(Cursor.Position))
                        {
                            _tooltipContent.Hide(this.FindForm());
                        }
                    }
                }
            }
            else
            {
                _tooltipContent.Hide(this.FindForm());
            }
        }

        /// <summary>
        /// Fully paints three kinds of rows itself and sets Handled so the grid skips its own
        /// painting for them: level-0 title bars, collection nodes and container nodes. Any other
        /// row, such as a field row, falls through to normal painting and the cell-painting
        /// override.
        /// </summary>
        protected override void OnNodeRowPrePainting(object sender, DataGridViewRowPrePaintEventArgs e)
        {
            if (e.RowIndex > -1)
            {
                PropertyTreeNode node = GetPropertyTreeNode(e.RowIndex);
                if (node != null)
                {
                    // Title bar: a polygon with its top corners cut, in ActiveCaption when the
                    // current row belongs to this group and ControlDark otherwise, topped by a
                    // white bold name and an expand or collapse icon.
                    if (node.Level == 0)
                    {
                        Rectangle rootRect = e.RowBounds;
                        Rectangle titleRect = new Rectangle(rootRect.X, e.RowBounds.Y, e.RowBounds.Width, e.RowBounds.Height);

                        // The whole row is cleared to the grid background first, because the
                        // polygon leaves its top-left and top-right corners uncovered.
                        using (Brush backBrush = new SolidBrush(DataGridView.BackgroundColor))
                        {
                            e.Graphics.FillRectangle(backBrush, e.RowBounds);
                        }

                        // The top edge runs at Y+5 and is inset 4 px on each side (p5, p6), while
                        // the sides start at Y+9, which cuts 4-px diagonal corners.
                        Point p1 = new Point(titleRect.X, titleRect.Y + 5 + 4);
                        Point p2 = new Point(titleRect.X, titleRect.Y + titleRect.Height);
                        Point p3 = new Point(titleRect.X + titleRect.Width, titleRect.Y + titleRect.Height);
                        Point p4 = new Point(titleRect.X + titleRect.Width, titleRect.Y + 5 + 4);
                        Point p5 = new Point(titleRect.X + titleRect.Width - 4, titleRect.Y + 5);
                        Point p6 = new Point(titleRect.X + 4, titleRect.Y + 5);
                        int buttonIndent = 4;

                        // A group runs from this title row up to, but not including, the next
                        // title row; the last group runs to RowCount.
                        PropertyTreeNode nextRootNode = GetPropertyTreeNode(e.RowIndex).NextSiblingNode;
                        int fromRow = e.RowIndex;
                        int toRow = nextRootNode == null ? DataGridView.RowCount : nextRootNode.RowIndex;
                        int currentRow = DataGridView.CurrentRow == null ? -1 : DataGridView.CurrentRow.Index;

                        Color titleBackgroundColor = SystemColors.ControlDark;
                        // For a title at row 3 and the next title at row 10, a current row of 7
                        // lies in [3, 10) and gets ActiveCaption; a current row of 10 does not.
                        if (currentRow != -1 && currentRow >= fromRow && currentRow < toRow)
                        {
                            titleBackgroundColor = SystemColors.ActiveCaption;
                        }

                        using (Brush titleBackBrush = new SolidBrush(titleBackgroundColor))
                        {
                            e.Graphics.FillPolygon(titleBackBrush, new Point[] { p1, p2, p3, p4, p5, p6, p1 });
                        }

                        // The icon starts at (X+W-16, Y+10), next to the square that
                        // OnNodeCellClick hit-tests for toggling.
                        if (node.IsExpanded)
                        {
                            int x = titleRect.X + titleRect.Width - buttonIndent;
                            int y = titleRect.Y + 5;
                            Point icoStartPoint = new Point(x - 12, y + 5);

                            GraphicUtility.DrawCollapseIcon(e.Graphics, icoStartPoint, Color.White);
                        }
                        else
                        {
                            int x = titleRect.X + titleRect.Width - buttonIndent;
                            int y = titleRect.Y + 5;
                            Point icoStartPoint = new Point(x - 12, y + 5);

                            GraphicUtility.DrawExpandIcon(e.Graphics, icoStartPoint, Color.White);
                        }

                        if (node.DisplayName != null)
                        {
                            DataGridViewCellStyle rootStyle = DataGridView.DefaultCellStyle;
                            using (Brush fontBrush = new SolidBrush(Color.White))
                            {
                                if (node.DisplayName != null)
                                {
                                    Font font = new Font(rootStyle.Font, FontStyle.Bold);
                                    e.Graphics.DrawString(node.DisplayName, font, fontBrush, titleRect.X + 6, titleRect.Y + 2 + 5, StringFormat.GenericDefault);
                                    if (!node.Valid)
                                    {
                                        // The warning icon is drawn after the name only when the
                                        // problem is not already visible on an expanded child row:
                                        // the node is a field, it is collapsed, or it has no
                                        // children.
                                        if (node.NodeType == PropertyTreeNodeType.Field || !node.IsExpanded || node.Nodes.Count == 0)
                                        {
                                            int nameEndPoint = (int)e.Graphics.MeasureString(node.DisplayName, font).Width;
                                            Point startPoint = new Point(rootRect.X + nameEndPoint + 10, titleRect.Y + 2 + 5);
                                            DrawWarningIcon(e.Graphics, titleBackgroundColor, node, startPoint, titleRect);
                                        }
                                    }
                                }
                            }
                        }

                        // Handled stops the grid from painting this row again over the title bar.
                        e.Handled = true;
                    }
                    else if (node is MetadataCollectionBasePropertyTreeNode)
                    {
                        // Collection row: a Control-coloured band inset 10 px from the left,
                        // outlined on the left, bottom and right sides, with tool buttons and a
                        // plus/minus box placed at the same positions used for field names.
                        Rectangle bounds = new Rectangle(e.RowBounds.X + 10, e.RowBounds.Y, e.RowBounds.Width - 10, e.RowBounds.Height);
                        MetadataCollectionBasePropertyTreeNode collectionNode = (MetadataCollectionBasePropertyTreeNode)node;

                        using (Brush backBrush = new SolidBrush(DataGridView.BackgroundColor))
                        {
                            e.Graphics.FillRectangle(backBrush, e.RowBounds);
                        }

                        using (Brush backBrush = new SolidBrush(SystemColors.Control))
                        {
                            e.Graphics.FillRectangle(backBrush, bounds);
                        }

                        int boundsX = bounds.X;
                        int boundsY = bounds.Y;
                        int nodeIndent = GetNodeIndent(node);
                        int textIndent = nodeIndent + 15;

                        // No top line is drawn, so the bottom line of the row above serves as this
                        // band's top border.
                        using (Pen gridPen = new Pen(DataGridView.GridColor))
                        {
                            e.Graphics.DrawLine(gridPen, bounds.Left, bounds.Top, bounds.Left, bounds.Bottom - 1);
                            e.Graphics.DrawLine(gridPen, bounds.Left, bounds.Bottom - 1, bounds.Right - 1, bounds.Bottom - 1);
                            e.Graphics.DrawLine(gridPen, bounds.Right - 1, bounds.Top, bounds.Right - 1, bounds.Bottom);
                        }

                        // Drawing the buttons also sets their Bounds, which the click and
                        // mouse-move handlers then hit-test.
                        this.DrawToolButtons(e.Graphics, node, bounds);

                        // A plus/minus box appears only when the collection already has child
                        // nodes.
                        if (this.ShowPlusMinus)
                        {
                            if (node.Nodes.Count > 0)
                            {
                                if (node.IsExpanded)
                                {
                                    DrawMinus(e.Graphics, Pens.Black, new Rectangle(boundsX + 3 + nodeIndent, boundsY + 6, 8, 8));
                                }
                                else
                                {
                                    DrawPlus(e.Graphics, Pens.Black, new Rectangle(boundsX + 3 + nodeIndent, boundsY + 6, 8, 8));
                                }
                            }
                        }

                        DataGridViewCellStyle nodeStyle = DataGridView.DefaultCellStyle;
                        using (Brush fontBrush = new SolidBrush(Color.Black))
                        {
                            if (node.DisplayName != null)
                            {
                                e.Graphics.DrawString(node.DisplayName, nodeStyle.Font, fontBrush, bounds.X + textIndent, bounds.Y + 4, StringFormat.GenericDefault);
                                if (!node.Valid)
                                {
                                    // A collection shows its warning icon when collapsed or when
                                    // it is overflowing, so the overflow warning stays visible
                                    // even while it is expanded.
                                    if (!node.IsExpanded || collectionNode.IsOverflow)
                                    {
                                        int nameEndPoint = (int)e.Graphics.MeasureString(node.DisplayName, nodeStyle.Font).Width;
                                        Point startPoint = new Point(bounds.X + textIndent + nameEndPoint + 5, bounds.Y + 2);
                                        DrawWarningIcon(e.Graphics, SystemColors.Control, node, startPoint, bounds);
                                    }
                                }
                            }
                        }

                        e.Handled = true;
                    }
                    else if (node.NodeType == PropertyTreeNodeType.Container)
                    {
                        // Container row: the same kind of band, drawn dark gray when the container
                        // is an item directly inside a collection and Control-coloured otherwise,
                        // so collection items stand out from plain groups.
                        Rectangle bounds = new Rectangle(e.RowBounds.X + 10, e.RowBounds.Y, e.RowBounds.Width - 10, e.RowBounds.Height);
                        using (Brush backBrush = new SolidBrush(DataGridView.BackgroundColor))
                        {
                            e.Graphics.FillRectangle(backBrush, e.RowBounds);
                        }

                        if (node.Parent is MetadataCollectionBasePropertyTreeNode)
                        {
                            using (Brush backBrush = new SolidBrush(Color.DarkGray))
                            {
                                e.Graphics.FillRectangle(backBrush, bounds);
                            }
                        }
                        else
                        {
                            using (Brush backBrush = new SolidBrush(SystemColors.Control))
                            {
                                e.Graphics.FillRectangle(backBrush, bounds);
                            }
                        }
                        int boundsX = bounds.X;
                        int boundsY = bounds.Y;
                        int nodeIndent = GetNodeIndent(node);
                        int textIndent = nodeIndent + 15;

                        using (Pen gridPen = new Pen(DataGridView.GridColor))
                        {
                            e.Graphics.DrawLine(gridPen, bounds.Left, bounds.Top, bounds.Left, bounds.Bottom - 1);
                            e.Graphics.DrawLine(gridPen, bounds.Left, bounds.Bottom - 1, bounds.Right - 1, bounds.Bottom - 1);
                            e.Graphics.DrawLine(gridPen, bounds.Right - 1, bounds.Top, bounds.Right - 1, bounds.Bottom);
                        }

                        if (ShowPlusMinus)
                        {
                            // The box depends on Nodes.UsedCount here, not on Nodes.Count as in
                            // the other branches.
                            if (node.Nodes.UsedCount > 0)
                            {
                                if (node.IsExpanded)
                                {
                                    DrawMinus(e.Graphics, Pens.Black, new Rectangle(boundsX + 3 + nodeIndent, boundsY + 6, 8, 8));
                                }
                                else
                                {
                                    DrawPlus(e.Graphics, Pens.Black, new Rectangle(boundsX + 3 + nodeIndent, boundsY + 6, 8, 8));
                                }
                            }
                        }

                        DataGridViewCellStyle nodeStyle = DataGridView.DefaultCellStyle;
                        using (Brush fontBrush = new SolidBrush(Color.Black))
                        {
                            if (node.DisplayName != null)
                            {
                                e.Graphics.DrawString(node.DisplayName, nodeStyle.Font, fontBrush, bounds.X + textIndent, bounds.Y + 4, StringFormat.GenericDefault);
                                if (node is MetadataChoicePropertyTreeNode)
                                {
                                    int nameEndPoint = (int)e.Graphics.MeasureString(((MetadataChoicePropertyTreeNode)node).ChoiceName, nodeStyle.Font).Width;
                                    // The choice name is right-aligned just left of the tool
                                    // buttons, which take 20 px each. For example, with a band at
                                    // X=10 and 290 wide, two buttons and a 50-px name, it starts
                                    // at 10+290-40-50-5 = 205.
                                    e.Graphics.DrawString(((MetadataChoicePropertyTreeNode)node).ChoiceName, nodeStyle.Font, fontBrush, bounds.X + bounds.Width - node.ToolButtons.Count * 20 - nameEndPoint - 5, bounds.Y + 4, StringFormat.GenericDefault);
                                }
                                if (!node.Valid)
                                {
                                    // The warning icon is shown when the container is collapsed or
                                    // empty, because otherwise its invalid children show their own
                                    // icons.
                                    if (!node.IsExpanded || node.Nodes.Count == 0)
                                    {
                                        int nameEndPoint = (int)e.Graphics.MeasureString(node.DisplayName, nodeStyle.Font).Width;
                                        Point startPoint = new Point(bounds.X + textIndent + nameEndPoint + 5, bounds.Y + 2);
                                        DrawWarningIcon(e.Graphics, SystemColors.Control, node, startPoint, bounds);
                                    }
                                }
                            }
                        }

                        // Tool buttons are drawn last in this branch, so their glyphs lie over any
                        // text that reaches the right end of the band.
                        this.DrawToolButtons(e.Graphics, node, bounds);

                        e.Handled = true;
                    }
                }
            }
        }

        /// <summary>
        /// Paints cells of rows that OnNodeRowPrePainting did not claim. Column 0 always gets the
        /// indented tree drawing: tree lines, plus/minus, name and warning. The other columns are
        /// custom-painted only for metadata field nodes; everything else keeps the grid's default
        /// painting.
        /// </summary>
        protected override void OnNodeCellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            if (e.RowIndex >= 0)
            {
                Color color = this.DataGridView.GridColor;
                PropertyTreeNode node;
                if (e.ColumnIndex == 0)
                {
                    node = GetPropertyTreeNode(e.RowIndex);
                    // The name cell is drawn in a band inset 10 px from the left, the same inset
                    // the pre-paint bands use, so names line up across row kinds.
                    Rectangle bounds = new Rectangle(e.CellBounds.X + 10, e.CellBounds.Y, e.CellBounds.Width - 10, e.CellBounds.Height);
                    // Unselected cells use HighLightColor when the node is highlighted and Control
                    // otherwise; selected cells use the style's selection colours.
                    if ((e.State & DataGridViewElementStates.Selected) == 0)
                    {
                        if (node.IsHighlight)
                        {
                            DrawPropertyCellBackground(e.Graphics, DataGridView.BackgroundColor, e.CellBounds);
                            DrawPropertyCellBackground(e.Graphics, HighLightColor, bounds);
                            DrawPropertyCell(e.Graphics, HighLightColor, e.CellStyle.ForeColor, e.CellStyle.Font, bounds, node, false);
                        }
                        else
                        {
                            DrawPropertyCellBackground(e.Graphics, DataGridView.BackgroundColor, e.CellBounds);
                            DrawPropertyCellBackground(e.Graphics, SystemColors.Control, bounds);
                            DrawPropertyCell(e.Graphics, SystemColors.Control, e.CellStyle.ForeColor, e.CellStyle.Font, bounds, node, false);
                        }

                        if (this.ShowGridLines)
                        {
                            using (Pen gridPen = new Pen(color))
                            {
                                e.Graphics.DrawLine(gridPen, bounds.Left, bounds.Top, bounds.Left, bounds.Bottom - 1);
                                e.Graphics.DrawLine(gridPen, bounds.Left, bounds.Bottom - 1, bounds.Right - 1, bounds.Bottom - 1);
                                // The right border is left out for container rows so the name cell
                                // runs into the next column without a divider.
                                if (GetPropertyTreeNode(e.RowIndex).NodeType != PropertyTreeNodeType.Container)
                                {
                                    e.Graphics.DrawLine(gridPen, bounds.Right - 1, bounds.Top, bounds.Right - 1, bounds.Bottom);
                                }
                            }
                        }

                        e.Handled = true;
                    }
                    else
                    {
                        // The selected branch draws the same layout, but with SelectionBackColor
                        // and SelectionForeColor.
                        DrawPropertyCellBackground(e.Graphics, DataGridView.BackgroundColor, e.CellBounds);
                        DrawPropertyCellBackground(e.Graphics, e.CellStyle.SelectionBackColor, bounds);
                        DrawPropertyCell(e.Graphics, e.CellStyle.SelectionBackColor, e.CellStyle.SelectionForeColor, e.CellStyle.Font, bounds, node, false);
                        if (this.ShowGridLines)
                        {
                            using (Pen gridPen = new Pen(color))
                            {
                                e.Graphics.DrawLine(gridPen, bounds.Left, bounds.Top, bounds.Left, bounds.Bottom - 1);
                                e.Graphics.DrawLine(gridPen, bounds.Left, bounds.Bottom - 1, bounds.Right - 1, bounds.Bottom - 1);
                                if (GetPropertyTreeNode(e.RowIndex).NodeType != PropertyTreeNodeType.Container)
                                {
                                    e.Graphics.DrawLine(gridPen, bounds.Right - 1, bounds.Top, bounds.Right - 1, bounds.Bottom);
                                }
                            }
                        }

                        e.Handled = true;
                    }
                }
                else
                {
                    Rectangle bounds = e.CellBounds;
                    node = this.GetPropertyTreeNode(e.RowIndex);
                    // Only metadata field nodes are painted here; other nodes in these columns
                    // fall through with Handled false and get default painting.
                    if (node.NodeType == PropertyTreeNodeType.Field && node is MetadataPropertyTreeNode)
                    {
                        MetadataPropertyTreeNode fieldNode = node as MetadataPropertyTreeNode;
                        // A field with no EditElement has no value to show. Its cell is left
                        // blank, or shows a gray italic placeholder when the field is optional,
                        // and it still gets its tool buttons and grid lines.
                        if (fieldNode.EditElement == null)
                        {
                            Color grayColor = Color.Gray;
                            string text = ResourceMgr.Instance.GetString("MetadataEditor_RequiredField");
                            DrawPropertyCellBackground(e.Graphics, DataGridView.BackgroundColor, e.CellBounds);
                            using (Brush backBrush = new SolidBrush(e.CellStyle.BackColor))
                            {

                                using (Brush foreBrush = new SolidBrush(grayColor))
                                {
                                    e.Graphics.FillRectangle(backBrush, bounds);
                                    if (node.Conditionality == PropertyTreeNodeConditionality.Optional)
                                    {
                                        Font italicFont = new Font(e.CellStyle.Font, FontStyle.Italic);
                                        e.Graphics.DrawString(text, italicFont, foreBrush, bounds.X + 2, bounds.Y + 4, StringFormat.GenericDefault);
                                    }
                                }
                            }

                            if (fieldNode != null)
                            {
                                DrawToolButtons(e.Graphics, fieldNode, bounds);
                            }

                            if (this.ShowGridLines)
                            {
                                using (Pen gridPen = new Pen(color))
                                {
                                    // Value cells draw only the bottom and right lines; the left
                                    // edge comes from the name column's grid lines.
                                    e.Graphics.DrawLine(gridPen, bounds.Left, bounds.Bottom - 1, bounds.Right - 1, bounds.Bottom - 1);
                                    e.Graphics.DrawLine(gridPen, bounds.Right - 1, bounds.Top, bounds.Right - 1, bounds.Bottom - 1);
                                }
                            }
                            e.Handled = true;
                        }
                        else
                        {
                            // A field with an EditElement shows its current Value as plain text,
                            // followed by its tool buttons.
                            DrawPropertyCellBackground(e.Graphics, DataGridView.BackgroundColor, e.CellBounds);
                            using (Brush backBrush = new SolidBrush(e.CellStyle.BackColor))
                            {

                                using (Brush foreBrush = new SolidBrush(e.CellStyle.ForeColor))
                                {
                                    e.Graphics.FillRectangle(backBrush, bounds);
                                    e.Graphics.DrawString(node.Value, e.CellStyle.Font, foreBrush, bounds.X + 2, bounds.Y + 4, StringFormat.GenericDefault);
                                    if (fieldNode != null)
                                    {
                                        DrawToolButtons(e.Graphics, fieldNode, bounds);
                                    }
                                    if (this.ShowGridLines)
                                    {
                                        using (Pen gridPen = new Pen(color))
                                        {
                                            e.Graphics.DrawLine(gridPen, bounds.Left, bounds.Bottom - 1, bounds.Right - 1, bounds.Bottom - 1);
                                            e.Graphics.DrawLine(gridPen, bounds.Right - 1, bounds.Top, bounds.Right - 1, bounds.Bottom - 1);
                                        }
                                    }
                                }
                            }
                            e.Handled = true;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Level-0 and level-1 nodes both get an indent of 0, and each deeper level adds
        /// NodeIndent; with NodeIndent 16, level 3 gives (3-1)*16 = 32.
        /// </summary>
        protected override int GetNodeIndent(PropertyTreeNode node)
        {
            return node.Level == 0 ? node.Level * this.NodeIndent : (node.Level - 1) * this.NodeIndent;
        }

        /// <summary>
        /// Fills a rectangle with one colour and releases the brush straight away.
        /// </summary>
        private void DrawPropertyCellBackground(Graphics g, Color backColor, Rectangle bounds)
        {
            using (Brush bk1 = new SolidBrush(backColor))
            {
                g.FillRectangle(bk1, bounds);
            }
        }

        /// <summary>
        /// Draws the contents of a name cell inside cellBounds: tree connector lines when ShowLines
        /// is on, a plus/minus box, the name text and a warning icon. backColor is used for the
        /// warning icon's backing; foreColor is used for lines and text.
        /// </summary>
        private void DrawPropertyCell(Graphics g, Color backColor, Color foreColor, Font font, Rectangle cellBounds, PropertyTreeNode node, bool isSelected)
        {
            using (Brush bk = new SolidBrush(foreColor))
            {
                using (Pen bkPen = new Pen(backColor))
                {
                    using (Pen fr = new Pen(foreColor))
                    {
                        if (node != null)
                        {
                            int cellX = cellBounds.X;
                            int cellY = cellBounds.Y;
                            int nodeIndent = GetNodeIndent(node);
                            int textIndent = nodeIndent + 15;

                            // Connector geometry: the vertical trunk runs at nodeIndent-10, the
                            // elbow turns at Y+7 toward nodeIndent+3, and p5 to p6 is the drop at
                            // nodeIndent+7 from below the plus/minus box toward the first child.
                            Point p1 = new Point(nodeIndent - 10, cellY);
                            Point p2 = new Point(nodeIndent - 10, cellY + 3 + 4);
                            Point p3 = new Point(nodeIndent - 10, cellY + cellBounds.Height);
                            Point p4 = new Point(nodeIndent + 3, cellY + 3 + 4);
                            Point p5 = new Point(nodeIndent + 3 + 4, cellY + 3 + 8);
                            Point p6 = new Point(nodeIndent + 3 + 4, cellY + cellBounds.Height);
                            if (ShowLines)
                            {
                                if (node.Level > 0)
                                {
                                    // Any row above draws the upper half of the trunk and the
                                    // elbow into this node.
                                    PropertyTreeNode previousNode = GetPropertyTreeNode(node.RowIndex - 1);
                                    if (previousNode != null)
                                    {
                                        if (previousNode.Level == node.Level)
                                        {
                                            g.DrawLine(fr, p1, p2);
                                            g.DrawLine(fr, p2, p4);
                                        }
                                        else
                                        {
                                            g.DrawLine(fr, p1, p2);
                                            g.DrawLine(fr, p2, p4);
                                        }
                                    }

                                    // The trunk continues to the bottom only if the next row is a
                                    // sibling at the same level; a visible deeper next row gets
                                    // the drop toward the child instead.
                                    PropertyTreeNode nextNode = GetPropertyTreeNode(node.RowIndex + 1);
                                    if (nextNode != null)
                                    {
                                        if (nextNode.Level == node.Level)
                                        {
                                            g.DrawLine(fr, p2, p3);
                                        }
                                        else if (nextNode.Level > node.Level && nextNode.Visible)
                                        {
                                            g.DrawLine(fr, p5, p6);
                                        }
                                    }

                                    // Walks from this node up through its ancestors. Each one with
                                    // a later sibling draws a full-height vertical line at its own
                                    // indent minus 10, so that ancestor branches pass through this
                                    // row toward siblings further down.
                                    PropertyTreeNode temp = node;
                                    while (true)
                                    {
                                        PropertyTreeNode nextSiblingNode = temp.NextSiblingNode;
                                        if (nextSiblingNode != null)
                                        {
                                            g.DrawLine(fr, new Point(GetNodeIndent(temp) - 10, cellY), new Point(GetNodeIndent(temp) - 10, cellY + cellBounds.Height));
                                        }

                                        temp = temp.Parent;
                                        if (temp == null)
                                        {
                                            break;
                                        }
                                    }
                                }
                                else if (node.Level == 0)
                                {
                                    // Level-0 nodes draw only the drop toward a visible first
                                    // child, since they have no parent trunk.
                                    PropertyTreeNode nextNode = GetPropertyTreeNode(node.RowIndex + 1);
                                    if (nextNode != null)
                                    {
                                        if (nextNode.Level > node.Level && nextNode.Visible)
                                        {
                                            g.DrawLine(fr, p5, p6);
                                        }
                                    }
                                }
                            }

                            if (ShowPlusMinus)
                            {
                                // The plus/minus box uses Nodes.Count, so any node with children
                                // gets one, whether or not those children are used.
                                if (node.Nodes.Count > 0)
                                {
                                    if (node.IsExpanded)
                                    {
                                        DrawMinus(g, fr, new Rectangle(cellX + 3 + nodeIndent, cellY + 6, 8, 8));
                                    }
                                    else
                                    {
                                        DrawPlus(g, fr, new Rectangle(cellX + 3 + nodeIndent, cellY + 6, 8, 8));
                                    }
                                }
                            }

                            if (node.DisplayName != null)
                            {
                                g.DrawString(node.DisplayName, font, bk, cellBounds.X + 2 + textIndent, cellBounds.Y + 4, StringFormat.GenericDefault);
                                if (!node.Valid)
                                {
                                    // Same rule as on title rows: warn next to the name unless
                                    // expanded children already show the problem.
                                    if (node.NodeType == PropertyTreeNodeType.Field || !node.IsExpanded || node.Nodes.Count == 0)
                                    {
                                        int nameEndPoint = (int)g.MeasureString(node.DisplayName, font).Width;
                                        Point startPoint = new Point(cellBounds.X + textIndent + nameEndPoint + 7, cellBounds.Y + 2);
                                        DrawWarningIcon(g, backColor, node, startPoint, cellBounds);
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Makes the value column of the given row current and opens its editor with the text
        /// selected.
        /// </summary>
        private void EditRow(int rowIndex)
        {
            this.DataGridView.CurrentCell = this.DataGridView[1, rowIndex];
            this.DataGridView.BeginEdit(true);
        }

        /// <summary>
        /// Scans downward from the row after rowIndex and returns the first row that is both
        /// visible and not read-only, or -1 when none remains.
        /// </summary>
        private int GetNextEditableRowIndex(int rowIndex)
        {
            int nextIndex = -1;
            int count = this.DataGridView.RowCount;
            for (int i = rowIndex + 1; i < count; i++)
            {
                PropertyTreeViewRow row = (PropertyTreeViewRow)this.DataGridView.Rows[i];
                if (row.Visible && !row.Node.ReadOnly)
                {
                    nextIndex = i;
                    break;
                }
            }

            return nextIndex;
        }

        /// <summary>
        /// Scans upward from rowIndex-1 down to row 1 for a visible, non-read-only row and returns
        /// -1 when none is found; row 0 is not examined.
        /// </summary>
        private int GetPreviousEditableRowIndex(int rowIndex)
        {
            int previousIndex = -1;
            int count = this.DataGridView.RowCount;
            for (int i = rowIndex - 1; i > 0; i--)
            {
                PropertyTreeViewRow row = (PropertyTreeViewRow)this.DataGridView.Rows[i];
                if (row.Visible && !row.Node.ReadOnly)
                {
                    previousIndex = i;
                    break;
                }
            }
            return previousIndex;
        }

        /// <summary>
        /// Lays out a node's tool buttons from right to left and draws them. It also stores each
        /// button's Bounds, which the click, double-click and mouse-move handlers hit-test.
        /// </summary>
        private void DrawToolButtons(Graphics g, PropertyTreeNode node, Rectangle bounds)
        {
            IList<IMenuStripItem> buttons = node.ToolButtons;
            if (buttons != null)
            {
                for (int i = 0; i < buttons.Count; i++)
                {
                    // Button i is a 16×16 square at X+W-(i+1)*20, Y+3; with bounds X=10 and 290
                    // wide, button 0 sits at 280 and button 1 at 260.
                    buttons[i].Bounds = new Rectangle(bounds.X + bounds.Width - (i + 1) * 20, bounds.Y + 3, 16, 16);
                    buttons[i].DrawGlyph(g);
                }
            }
        }

        /// <summary>
        /// Draws the 16×16 warning image at startPoint and records its rectangle in
        /// node.ErrorsBounds, which OnNodeCellMouseMove uses to show the error tooltip.
        /// </summary>
        private void DrawWarningIcon(Graphics g, Color backColor, PropertyTreeNode node, Point startPoint, Rectangle bounds)
        {
            // When the icon would stick out past the right edge, it is pulled back inside and its
            // square is cleared with backColor to cover the text beneath. For example, with bounds
            // from 10 to 210 and a start at 205 (205+16=221 > 210), the icon moves to 194.
            if (startPoint.X + 16 > bounds.X + bounds.Width)
            {
                startPoint.X = bounds.X + bounds.Width - 16;
                using (Brush backBrush = new SolidBrush(backColor))
                {
                    g.FillRectangle(backBrush, new Rectangle(startPoint.X, bounds.Y, 16, 16));
                }
            }

            g.DrawImage(_warningIcon, startPoint);
            node.ErrorsBounds = new Rectangle(startPoint, new Size(16, 16));
        }

        /// <summary>
        /// Raised when the hover delay ends; a handler fills the args' Content with the overview
        /// text for the node under the pointer, or leaves it null for none.
        /// </summary>
        public event PropertyTreeViewNodeOverviewContentNeededEventHandler NodeOverviewContentNeeded;

        /// <summary>
        /// Timer tick for the overview tooltip. It stops the timer so the tooltip is requested
        /// once, hit-tests the pointer's current position, asks the handlers for content about that
        /// row's node, and shows the text below the pointer if it is not blank.
        /// </summary>
        private void _contentTimer_Tick(object sender, EventArgs e)
        {
            _contentTimer.Enabled = false;
            if (this.NodeOverviewContentNeeded != null)
            {
                Point mousePosition = this.DataGridView.PointToClient(Cursor.Position);
                // The row is found again at tick time, so if the pointer has moved, the tooltip
                // describes the row now under it, not the row that armed the timer.
                DataGridView.HitTestInfo info = this.DataGridView.HitTest(mousePosition.X, mousePosition.Y);
                if (info.RowIndex > -1)
                {
                    PropertyTreeNode node = ((PropertyTreeViewRow)this.DataGridView.Rows[info.RowIndex]).Node;

                    PropertyTreeViewNodeOverviewContentNeededEventArgs args = new PropertyTreeViewNodeOverviewContentNeededEventArgs(node);

                    this.NodeOverviewContentNeeded(this, args);

                    string content = args.Content;

                    // Null, empty or whitespace-only content shows nothing, and nothing is shown
                    // when the view is not on a form.
                    if (content != null && !string.IsNullOrEmpty(content.Trim()) && this.FindForm() != null)
                    {
                        this._tooltipContent.Show(content, this.FindForm(), this.FindForm().PointToClient(new Point(Control.MousePosition.X + 5, Control.MousePosition.Y + 50)));
                    }
                }
            }
        }

        /// <summary>
        /// Disposing the components container also disposes _contentTimer, which was created inside
        /// it.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates the container and the overview timer with its 1000 ms interval and Tick handler,
        /// then applies this control's resources. The constructor calls it before anything that
        /// touches _contentTimer.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MetadataPropertyTreeView));
            this._contentTimer = new System.Windows.Forms.Timer(this.components);
            this.SuspendLayout();
            // 
            // _contentTimer
            // 
            this._contentTimer.Interval = 1000;
            this._contentTimer.Tick += new System.EventHandler(this._contentTimer_Tick);
            // 
            // MetadataPropertyTreeView
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Name = "MetadataPropertyTreeView";
            this.ResumeLayout(false);

        }
    }
}
