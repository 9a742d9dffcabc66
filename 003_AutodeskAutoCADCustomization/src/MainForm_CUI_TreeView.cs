/*
 * Builds the customization tree's nodes for tablet menus and tablet buttons, each node holding its
 * customization object in Tag. A tablet menu row node creates one column node per menu column,
 * mapping each column to a slot in the menu's flat item list. Column nodes send reordering,
 * cloning and command-list drops up to their row. The tablet buttons container creates click nodes
 * for the four standard button groups and for any custom group that has an alias. Each click node
 * lists its group's button items as button nodes, which likewise hand edits to their click node,
 * and clearing an assignment blanks the item and refreshes its label rather than removing the
 * node.
 */
using System;
using System.Collections;
using System.Collections.Specialized;
using System.Text;
using System.Windows.Forms;

using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Internal.PropertyInspector;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.Customization
{
    #region Tablet Menu
    /// <summary>
    /// Tree node for one row of a tablet menu. Its Tag is the TabletMenu, and its children are one
    /// column node per menu column.
    /// </summary>
    internal class CUITabletMenuRowNode : CUIContainerTreeNode
    {
        /// <summary>
        /// Empty list, so no tree node type may be dragged onto a row.
        /// </summary>
        public readonly static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[] { };

        /// <summary>
        /// Zero-based row number. It is used both for the letter label and to locate this row's
        /// items in the menu's flat item list.
        /// </summary>
        int mRow = 0;

        public CUITabletMenuRowNode(int row, CustomizationSection cuiFile, TabletMenu tabletMenu) :
            base(cuiFile, tabletMenu, NodeTypes.TabletMenuRow, TreeNodeImageIndex.TabletMenus, null, false)
        {
            mRow = row;
            InternalUpdateLabel();
        }

        /// <summary>
        /// Labels the row with base-26 letters, left-padded with 'A' so every row of the menu shows
        /// the same number of letters. Example: a menu with 30 rows needs two letters, because 29
        /// has two base-26 digits. Row 3 then becomes "D" and is padded to "AD", and row 27 becomes
        /// "BB".
        /// </summary>
        internal void InternalUpdateLabel()
        {
            String resStr = LocalResources.GetString("TV_Row");
            String rowCount = "";
            TabletMenu tm = this.Tag as TabletMenu;
            int col = 0;
            // Counts the base-26 digits of the highest row index; the do-while yields at least one
            // digit, even for a single-row menu.
            int c2 = tm.Rows - 1;
            do
            {
                col++;
                c2 = c2 / 26;
            } while (c2 > 0);
            c2 = mRow;
            // Builds the letters least significant first, prepending each one so the string reads
            // most significant first. Row 0 still gets "A" because the loop body runs once.
            do
            {
                // Digits 0 to 25 map to 'A' through 'Z', and the byte mask leaves those letters
                // unchanged.
                rowCount = String.Format("{0}", (char)(('A' + (c2 % 26)) & 0xFF)) + rowCount;
                c2 = c2 / 26;
            } while (c2 > 0);
            while (rowCount.Length < col)
                rowCount = 'A' + rowCount;
            Text = String.Format(resStr, rowCount);
        }


        /// <summary>
        /// Reports success without changing the TabletMenu data.
        /// </summary>
        protected override bool OnDeleteElement()
        {
            return true;
        }

        /// <summary>
        /// The row's own text is set only by InternalUpdateLabel, so a label refresh here is passed
        /// on to the parent tablet menu node instead.
        /// </summary>
        internal override void UpdateLabel()
        {
            CUITabletMenuNode p = Parent as CUITabletMenuNode;
            if (p != null)
                p.UpdateLabel();
        }

        /// <summary>
        /// Reads the menu from the parent node's Tag. Items are stored row-major in one list, so
        /// this row's items start at mRow * Columns; with 4 columns, row 2 covers indexes 8 to 11.
        /// A slot past the end of the list gets a new TabletMenuItem built for the menu, so every
        /// column still has a node.
        /// </summary>
        internal override void PopulateChildNodes()
        {
            TabletMenu tm = Parent.Tag as TabletMenu;
            int columns = tm.Columns;
            for (int i = 0; i < columns; i++)
            {
                int idx = mRow * columns + i;
                TabletMenuItem tmi;
                if (idx < tm.TabletMenuItems.Count)
                    tmi = tm.TabletMenuItems[idx];
                else
                    tmi = new TabletMenuItem(tm);
                CUITabletMenuColumnNode node = new CUITabletMenuColumnNode(tmi, i + 1, mCUIFile);
                Nodes.Add(node);
            }
        }

        internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
        {
            // Entries that come from the control list can't be placed in a tablet cell.
            if (cle.Source == CommandList.kControl)
                return null;

            // The macro is cloned into this customization file first; if that yields null, the
            // drop is abandoned.
            MenuMacro mm = cloneMenuMacro(mCUIFile, cle.MenuMacro);
            if (mm == null)
                return null;

            // A drop on the middle of a column node assigns the macro to that exact cell,
            // replacing whatever the cell held.
            if ((noMode == MultiSelectTreeview.NodeOverMode.Middle) && ( insertionNode != null) && (insertionNode is CUITabletMenuColumnNode))
            {
                // Insert Here
                TabletMenuItem tmi = insertionNode.Tag as TabletMenuItem;
                if (tmi != null)
                {
                    tmi.MacroID = mm.ElementID;
                    CUITreeNode tn = insertionNode as CUITreeNode;
                    tn.UpdateLabel();
                    return insertionNode;
                }
            }
            else
            {
                // Did not drop right on a node, look for next vacant node
                TabletMenuItem firstEmpty = null;
                // Scans the columns left to right and takes the first blank cell, so filled cells
                // are never overwritten on this path.
                foreach (TreeNode tn in Nodes)
                {
                    TabletMenuItem tmi = tn.Tag as TabletMenuItem;
                    if ((tmi != null) && tmi.BlankLine)
                    {
                        firstEmpty = tmi;
                        break;
                    }
                }

                // When every column is already filled, an alert is shown and nothing is assigned.
                if (firstEmpty != null)
                {
                    firstEmpty.MacroID = mm.ElementID;
                    // The target node is looked up again by its Tag, so the refreshed label is the
                    // one showing that item.
                    CUITreeNode ntn = MSTreeView.FindTreeNodeTag(firstEmpty, Nodes) as CUITreeNode;
                    ntn.UpdateLabel();
                    return ntn;
                }
                else
                    MainForm.ShowAlert(LocalResources.GetString("MSG_AllNodeAssigned"));
            }
            // Also reached when a middle drop lands on a node whose Tag isn't a TabletMenuItem.
            return null;
        }

        protected override void addContextMenuItems(ContextMenu cm)
        {
            addContextMenuDuplicateCopyPaste(cm);
        }
    }

    /// <summary>
    /// Tree node for one cell of a tablet menu row. Its Tag is the TabletMenuItem, and its label
    /// shows the column number and the assigned macro's name.
    /// </summary>
    internal class CUITabletMenuColumnNode : CUIItemTreeNode
    {
        public readonly static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[] { };

        /// <summary>
        /// One-based column number, since the row node passes i + 1; it is shown in the label.
        /// </summary>
        int mIndex;

        public CUITabletMenuColumnNode(TabletMenuItem tabletItem, int idx, CustomizationSection
            cuiFile)
            : base(cuiFile, tabletItem, NodeTypes.TabletMenuColumn, TreeNodeImageIndex.Command,
            null, false)
        {
            mIndex = idx;
            UpdateLabel();
        }

        /// <summary>
        /// Hides TreeNode.Tag behind a typed view, which returns null when the tag isn't a
        /// TabletMenuItem.
        /// </summary>
        public new TabletMenuItem Tag
        {
            get { return base.Tag as TabletMenuItem; }
            set { base.Tag = value; }
        }

        protected override bool OnDeleteElement()
        {
            return true;
        }

        /// <summary>
        /// Blank items skip the macro lookup. If no macro is found, or the macro has no macro
        /// object, the name part of the label is left empty.
        /// </summary>
        internal override void UpdateLabel()
        {
            String resStr = LocalResources.GetString("TV_Column");
            MenuMacro mm = null;

            if (!Tag.BlankLine)
                mm = mCUIFile.getMenuMacro((Tag as CustomizationReference).MacroID);

            if ((mm != null) && (mm.macro != null))
                Text = String.Format(resStr, mIndex, mm.macro.Name);
            else
                Text = String.Format(resStr, mIndex, "");
        }

        /// <summary>
        /// Reordering, cloning and command-list drops are all passed to the parent row node, which
        /// handles drops for every one of its cells.
        /// </summary>
        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            return parentHandleReordering(nodes, insertionNode, insertAfter);
        }

        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            return parentHandleCloning(sourceNode, nodeOver, noMode, ref mAction, ref cAction);
        }

        internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
        {
            return parentHandleCommandListDrop(cle, insertionNode, noMode, macroAction);
        }

        protected override void addContextMenuItems(ContextMenu cm)
        {
            addEditMenuItem(cm, "CM_ClearAssignment", new EventHandler(clearAssignment_Click));
            addContextMenuDuplicateCopyPaste(cm);
        }

        internal override void cm_Paste_Click(object sender, EventArgs e)
        {
            DoPaste(sender, e, true);
        }

        /// <summary>
        /// Acts on every selected node in the tree, not only this one, and skips nodes whose Tag
        /// isn't a TabletMenuItem. Each item is blanked in place, so its cell stays in the tree
        /// with an empty label.
        /// </summary>
        private void clearAssignment_Click(object sender, EventArgs e)
        {
            foreach (CUITreeNode node in MSTreeView.SelectedNodes)
            {
                TabletMenuItem mi = node.Tag as TabletMenuItem;
                if (mi != null)
                {
                    mCUIFile.BlankTabletMenuItem(mi);
                    node.UpdateLabel();
                }
            }
        }
    }
    #endregion

    #region Tablet Buttons
    /// <summary>
    /// Container node for tablet buttons. Its Tag is the ButtonGroupCollection, and its label comes
    /// from the resource "TV_TabletButtons".
    /// </summary>
    internal class CUITabletButtonsNode : CUIContainerTreeNode
    {
        public CUITabletButtonsNode(ButtonGroupCollection buttons, CustomizationSection cuiFile) :
            base(cuiFile, buttons, NodeTypes.TabletButtons, TreeNodeImageIndex.TabletButtons, "TV_TabletButtons", true)
        { }

        /// <summary>
        /// Only a hovered click node can accept a clone, and the request is forwarded to it;
        /// anywhere else the clone is refused with null.
        /// </summary>
        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            if (nodeOver is CUITabletClickNode)
                return nodeOver.OnCloneNode(sourceNode, nodeOver, noMode, ref mAction, ref cAction);
            return null;
        }

        /// <summary>
        /// The four standard click nodes are always added, even when GetGroupByNumber finds no
        /// group for that number. Custom groups follow them, labelled by their first alias.
        /// </summary>
        internal override void PopulateChildNodes()
        {
            ButtonGroupCollection btnGrps = this.Tag as ButtonGroupCollection;

            ButtonGroup btnGrp = btnGrps.GetGroupByNumber(1);
            populateTabletButtonGroup(this, LocalResources.GetString("TV_Click"), 0,
                btnGrp, mCUIFile);

            btnGrp = btnGrps.GetGroupByNumber(2);
            populateTabletButtonGroup(this, LocalResources.GetString("TV_ShiftClick"), 1,
                btnGrp, mCUIFile);

            btnGrp = btnGrps.GetGroupByNumber(3);
            populateTabletButtonGroup(this, LocalResources.GetString("TV_CtrlClick"), 2,
                btnGrp, mCUIFile);

            btnGrp = btnGrps.GetGroupByNumber(4);
            populateTabletButtonGroup(this, LocalResources.GetString("TV_CtrlShiftClick"), 3,
                btnGrp, mCUIFile);

            ArrayList customGroups = btnGrps.GetCustomGroups();
            int idx = 4;
            foreach (ButtonGroup cg in customGroups)
            {
                // A custom group with no alias gets no node.
                if (cg.Aliases.Count > 0)
                    populateTabletButtonGroup(this, cg.Aliases[0], idx, cg, mCUIFile);
                idx++;
            }
        }

        /// <summary>
        /// The click node is created even for a null group, so the standard entry still shows. Its
        /// children are filled only when a group exists; otherwise its ButtonGroup property creates
        /// a group later.
        /// </summary>
        private void populateTabletButtonGroup(CUITreeNode parent, String label, int index, ButtonGroup btnGroup, CustomizationSection cuiFile)
        {
            CUITabletClickNode thisNode = new CUITabletClickNode(btnGroup, label, cuiFile);
            parent.Nodes.Add(thisNode);
            if (btnGroup != null)
                thisNode.PopulateChildNodes();
        }
    }

    /// <summary>
    /// Tree node for one tablet click type: plain, Shift, Ctrl, Ctrl+Shift or custom. Its Tag is
    /// the ButtonGroup, which may start out null.
    /// </summary>
    internal class CUITabletClickNode : CUIContainerTreeNode
    {
        /// <summary>
        /// Only tablet button nodes may be dropped here, and only as children.
        /// </summary>
        public readonly static DropPlayloadType[] AllowedDragDropPayLoadTypes
            = new DropPlayloadType[] {
				new DropPlayloadType(typeof(CUITabletButtonNode), AllowedDropType.Child),
			};

        public CUITabletClickNode(ButtonGroup btnGrp, String label, CustomizationSection
            cuiFile)
            : base(cuiFile, btnGrp, NodeTypes.TabletClick, TreeNodeImageIndex.TabletButtons, label, false)
        { }

        /// <summary>
        /// Creates the group on first use when Tag is null. The label is compared
        /// case-insensitively with the localized click labels to pick an alias from BUTTONS1 to
        /// BUTTONS4, and a label matching none of them gets a group with no alias. The new group is
        /// stored in Tag so later calls reuse it. Returns null when the parent's Tag isn't a
        /// ButtonGroupCollection.
        /// </summary>
        public ButtonGroup ButtonGroup
        {
            get
            {
                if (Tag == null)
                {
                    ButtonGroupCollection btnGrps = Parent.Tag as ButtonGroupCollection;
                    if (btnGrps != null)
                    {
                        StringCollection aliasStringCollection = new StringCollection();
                        if (!Util.IsEmpty(Text))
                        {
                            if (Util.IsEqualNoCase(Text, LocalResources.GetString("TV_Click")))
                                aliasStringCollection.Add("BUTTONS1");
                            else if (Util.IsEqualNoCase(Text, LocalResources.GetString("TV_ShiftClick")))
                                aliasStringCollection.Add("BUTTONS2");
                            else if (Util.IsEqualNoCase(Text, LocalResources.GetString("TV_CtrlClick")))
                                aliasStringCollection.Add("BUTTONS3");
                            else if (Util.IsEqualNoCase(Text, LocalResources.GetString("TV_CtrlShiftClick")))
                                aliasStringCollection.Add("BUTTONS4");
                        }
                        ButtonGroup newBg = new ButtonGroup(btnGrps.Owner, aliasStringCollection, 0);
                        Tag = newBg;
                    }
                }
                return Tag as ButtonGroup;
            }
        }

        /// <summary>
        /// Reading ButtonGroup here may create the group. Numbering starts at 2, so the first
        /// button item is labelled as button 2.
        /// </summary>
        internal override void PopulateChildNodes()
        {
            ButtonGroup btnGrp = this.ButtonGroup;
            if ((btnGrp != null) && (btnGrp.ButtonItems != null))
            {
                int index = 2;
                foreach (ButtonItem item in btnGrp.ButtonItems)
                {
                    CUITabletButtonNode newNode = new CUITabletButtonNode(index++, item, mCUIFile);
                    Nodes.Add(newNode);
                }
            }
        }

        /// <summary>
        /// Reorders the group's ButtonItems list first, then rebuilds the children from it, so the
        /// numbers in the labels follow the new order.
        /// </summary>
        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            reOrderingNodes(this.ButtonGroup.ButtonItems, nodes, insertionNode, insertAfter);
            rePopulateChildNodes();
            return Nodes;
        }

        /// <summary>
        /// Drops and clones are handled by CUIMouseClickNode's shared helpers, which are given this
        /// node's group, created on demand if it was null.
        /// </summary>
        internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
        {
            return CUIMouseClickNode.buttonCLDrop(mCUIFile, this.ButtonGroup, this, cle, insertionNode, noMode, macroAction);
        }

        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            return CUIMouseClickNode.buttonClone(mCUIFile, this.ButtonGroup, this, sourceNode, nodeOver, noMode, ref mAction, ref cAction);
        }

        protected override void addContextMenuItems(ContextMenu cm)
        {
            addEditMenuItem(cm, "CM_NewButton", new EventHandler(newTabletButton_Click));

            addContextMenuDuplicateCopyPaste(cm);
        }

        void newTabletButton_Click(object sender, EventArgs e)
        {
            OnNewTableButton();
        }

        /// <summary>
        /// The new ButtonItem is built against the group and not kept here. The children are
        /// rebuilt from the group, and the last child is scrolled into view.
        /// </summary>
        internal void OnNewTableButton()
        {
            ButtonGroup btnGrp = this.ButtonGroup;
            new ButtonItem(btnGrp);
            rePopulateChildNodes();
            LastNode.EnsureVisible();
        }
    }

    /// <summary>
    /// Tree node for one button of a tablet click group. Its Tag is the ButtonItem, and its label
    /// shows the button's number and macro name.
    /// </summary>
    internal class CUITabletButtonNode : CUIItemTreeNode
    {
        /// <summary>
        /// Other tablet button nodes can be dropped next to this one, as siblings.
        /// </summary>
        public readonly static DropPlayloadType[] AllowedDragDropPayLoadTypes
            = new DropPlayloadType[] {
				new DropPlayloadType(typeof(CUITabletButtonNode), AllowedDropType.Sibling),
			};

        /// <summary>
        /// Display number passed in by the click node, starting at 2.
        /// </summary>
        int mIndex;

        public CUITabletButtonNode(int idx, ButtonItem buttonItem, CustomizationSection
            cuiFile)
            : base(cuiFile, buttonItem, NodeTypes.TabletButton, TreeNodeImageIndex.Command, null, false)
        {
            mIndex = idx;
            UpdateLabel();
        }

        public new ButtonItem Tag
        {
            get { return base.Tag as ButtonItem; }
            set { base.Tag = value; }
        }

        /// <summary>
        /// Blank items skip the macro lookup; without a named macro, the label shows the localized
        /// "none" text.
        /// </summary>
        internal override void UpdateLabel()
        {
            MenuMacro mm = null;

            if (!Tag.BlankLine)
                mm = mCUIFile.getMenuMacro((Tag as CustomizationReference).MacroID);

            String resStr = LocalResources.GetString("TV_Button");
            if ((mm != null) && (mm.macro != null))
                Text = String.Format(resStr, mIndex, mm.macro.Name);
            else
                Text = String.Format(resStr, mIndex, LocalResources.GetString("TV_None"));
        }

        /// <summary>
        /// Reordering, cloning and command-list drops are passed to the parent click node, which
        /// works on the whole group.
        /// </summary>
        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            return parentHandleReordering(nodes, insertionNode, insertAfter);
        }

        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            return parentHandleCloning(sourceNode, nodeOver, noMode, ref mAction, ref cAction);
        }

        internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
        {
            return parentHandleCommandListDrop(cle, insertionNode, noMode, macroAction);
        }

        protected override void addContextMenuItems(ContextMenu cm)
        {
            addEditMenuItem(cm, "CM_NewButton", new EventHandler(newTabletButton_Click));
            addEditMenuItem(cm, "CM_ClearAssignment", new EventHandler(clearAssignment_Click));
            addEditMenuItem(cm, "CM_Delete", new EventHandler(cm_Remove_Click));
            addContextMenuDuplicateCopyPaste(cm);
        }

        /// <summary>
        /// Removes the item from the parent's ButtonGroup. Returns false, leaving the data
        /// untouched, when the parent has no group or the item isn't in it.
        /// </summary>
        protected override bool OnDeleteElement()
        {
            ButtonGroup btnGrp = Parent.Tag as ButtonGroup;
            if ((btnGrp != null) && (btnGrp.ButtonItems.Contains(Tag)))
            {
                btnGrp.ButtonItems.Remove(Tag);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Acts on every selected node in the tree. Each ButtonItem is blanked and relabelled but
        /// stays in its group.
        /// </summary>
        private void clearAssignment_Click(object sender, EventArgs e)
        {
            foreach (CUITreeNode node in MSTreeView.SelectedNodes)
            {
                ButtonItem mi = node.Tag as ButtonItem;
                if (mi != null)
                {
                    mCUIFile.BlankButtonItem(mi);
                    node.UpdateLabel();
                }
            }
        }

        /// <summary>
        /// Adding a button from a button node appends it through the parent click node's group.
        /// </summary>
        private void newTabletButton_Click(object sender, EventArgs e)
        {
            CUITabletClickNode parent = Parent as CUITabletClickNode;
            parent.OnNewTableButton();
        }
    }
    #endregion
}
