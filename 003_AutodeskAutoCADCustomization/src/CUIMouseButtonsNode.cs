/*
 * Presents a menu group's mouse button assignments as a tree of click-type groups holding numbered
 * buttons, and applies drops, clones and edits to the underlying ButtonGroup data.
 * CUIMouseButtonsNode creates one lazily filled CUIMouseClickNode per button group: fixed groups 1
 * to 4 first, then custom groups named by their first alias. Each click node lists its ButtonItems
 * as CUIMouseButtonNode children, and the button nodes pass cloning, command list drops and
 * reordering up to their click node. The shared static updateOrAssignMacro either rewrites the
 * macro of the button under the cursor or fills the first blank button, creating a new button when
 * none is blank; it also creates tablet button nodes for non-mouse groups.
 */
using System;
using System.Collections;
using System.Collections.Specialized;
using System.Windows.Forms;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Internal;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// MouseButtons is a container node for MouseButtonGroups - each of which has a fixed function
    /// </summary>
    class CUIMouseButtonsNode : CUIContainerTreeNode
    {
        public CUIMouseButtonsNode(ButtonGroupCollection buttons, CustomizationSection cuiFile)
                : base(cuiFile, buttons, NodeTypes.MouseButtons, TreeNodeImageIndex.MouseButtons, "TV_MouseButtons", true)
        {
        }

        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode,
                                             ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            // Clones are accepted only when dropped onto a click group node, which does the work;
            // drops onto this container itself return null.
            if (nodeOver is CUIMouseClickNode)
            {
                return nodeOver.OnCloneNode(sourceNode, nodeOver, noMode, ref mAction, ref cAction);
            }
            return null;

        }

        internal override void PopulateChildNodes()
        {
            // With no mouse button collection, the branch stays empty.
            if (mCUIFile.MenuGroup.MouseButtons == null)
            {
                return;
            }

            ButtonGroupCollection root = mCUIFile.MenuGroup.MouseButtons;

            // Groups 1 to 4 get fixed localized labels for plain, Shift, Ctrl and Ctrl+Shift
            // clicks. A number with no group adds no node, because populateMouseButtonGroup skips
            // null groups.
            ButtonGroup btnGrp = root.GetGroupByNumber(1);
            populateMouseButtonGroup(this, LocalResources.GetString("TV_Click"), btnGrp, mCUIFile);

            btnGrp = root.GetGroupByNumber(2);
            populateMouseButtonGroup(this, LocalResources.GetString("TV_ShiftClick"), btnGrp, mCUIFile);

            btnGrp = root.GetGroupByNumber(3);
            populateMouseButtonGroup(this, LocalResources.GetString("TV_CtrlClick"), btnGrp, mCUIFile);

            btnGrp = root.GetGroupByNumber(4);
            populateMouseButtonGroup(this, LocalResources.GetString("TV_CtrlShiftClick"), btnGrp, mCUIFile);

            ArrayList grps = root.GetCustomGroups();
            int index = 4;
            foreach (ButtonGroup g in grps)
            {
                // Custom groups without any alias are skipped, since the first alias serves as
                // their label.
                if (g.Aliases.Count > 0)
                {
                    populateMouseButtonGroup(this, g.Aliases[0], g, mCUIFile);
                }
                index++;
            }
        }

        private void populateMouseButtonGroup(CUITreeNode parent, string label, ButtonGroup btnGroup, CustomizationSection cuiFile)
        {
            if (btnGroup != null)
            {
                CUIMouseClickNode node = new CUIMouseClickNode(btnGroup, label, cuiFile);
                parent.Nodes.Add(node);
                node.PopulateChildNodes();
            }

        }
    }

    class CUIMouseClickNode : CUIContainerTreeNode
    {
        public CUIMouseClickNode(ButtonGroup btnGrp, string label, CustomizationSection cuiFile)
                : base(cuiFile, btnGrp, NodeTypes.MouseClick, TreeNodeImageIndex.MouseButtonClick, label, false)
        {
            // Buttons are built lazily, so until then only the placeholder child exists.
            mLazyLoad = true;
        }

        /// <summary>
        /// Returns the node's ButtonGroup, creating one when the Tag is empty. The new group
        /// belongs to the owner of the parent's ButtonGroupCollection and gets the alias that
        /// matches the label: Click maps to AUX1, Shift to AUX2, Ctrl to AUX3 and Ctrl+Shift to
        /// AUX4, and any other label gets no alias. The created group is stored in Tag so later
        /// calls reuse it. The result is null when the parent's Tag is not a ButtonGroupCollection.
        /// </summary>
        public ButtonGroup ButtonGroup
        {
            get
            {
                if (Tag == null)
                {
                    ButtonGroupCollection col = Parent.Tag as ButtonGroupCollection;
                    if (col != null)
                    {
                        StringCollection aliases = new StringCollection();
                        if (!Util.IsEmpty(Text))
                        {
                            if (Util.IsEqualNoCase(Text, LocalResources.GetString("TV_Click")))
                                aliases.Add("AUX1");
                            else if (Util.IsEqualNoCase(Text, LocalResources.GetString("TV_ShiftClick")))
                                aliases.Add("AUX2");
                            else if (Util.IsEqualNoCase(Text, LocalResources.GetString("TV_CtrlClick")))
                                aliases.Add("AUX3");
                            else if (Util.IsEqualNoCase(Text, LocalResources.GetString("TV_CtrlShiftClick")))
                                aliases.Add("AUX4");
                        }

                        ButtonGroup grp = new ButtonGroup(col.Owner, aliases, 0);
                        Tag = grp;
                    }
                }
                return Tag as ButtonGroup;
            }
        }

        internal override void PopulateChildNodes()
        {
            if (mLazyLoad)
            {
                createLazyNode();
                return;
            }

            ButtonGroup btnGrp = this.ButtonGroup;
            if (btnGrp != null && btnGrp.ButtonItems != null)
            {
                // Button numbering starts at 2, so a group with three items shows buttons 2, 3 and
                // 4.
                int idx = 2;
                foreach (ButtonItem btnItem in btnGrp.ButtonItems)
                {
                    CUIMouseButtonNode node = new CUIMouseButtonNode(idx++, btnItem, mCUIFile);
                    Nodes.Add(node);
                }
            }
        }

        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            // Reorders the group's ButtonItems list, then rebuilds the children so the button
            // numbers follow the new order.
            reOrderingNodes(this.ButtonGroup.ButtonItems, nodes, insertionNode, insertAfter);
            rePopulateChildNodes();
            return this.Nodes;
        }

        internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
        {
            return buttonCLDrop(mCUIFile, this.ButtonGroup, this, cle, insertionNode, noMode, macroAction);
        }

        /// <summary>
        /// Command list entries whose source is kControl are refused with null. For any other
        /// entry, the macro is cloned into the target CUI file and assigned through
        /// updateOrAssignMacro; null is returned when cloning fails.
        /// </summary>
        internal static TreeNode buttonCLDrop(CustomizationSection cui, ButtonGroup btnGroup, CUITreeNode tn,
                                               CommandListEntry cle, TreeNode insertionNode,
                                               MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
        {
            if (cle.Source == CommandList.kControl)
                return null;
            else
            {
                MenuMacro macro = CUITreeNode.cloneMenuMacro(cui, cle.MenuMacro);
                return (macro == null ? null : updateOrAssignMacro(cui, btnGroup, tn, macro, insertionNode, noMode));
            }
        }

        /// <summary>
        /// A drop into the middle of an existing mouse or tablet button node sets that button's
        /// MacroID and relabels it. Any other drop assigns the macro to the first blank button, or
        /// adds a new button when none is blank. The returned node is the one that now shows the
        /// macro, or null when the target node carries no ButtonItem.
        /// </summary>
        private static TreeNode updateOrAssignMacro(CustomizationSection cui, ButtonGroup btnGroup, CUITreeNode btnGroupNode,
                                                   MenuMacro menuMac, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode)
        {
            if (noMode == MultiSelectTreeview.NodeOverMode.Middle && insertionNode != null
                && (insertionNode is CUIMouseButtonNode || insertionNode is CUITabletButtonNode))
            {
                ButtonItem btnItem = insertionNode.Tag as ButtonItem;
                if (btnItem != null)
                {
                    btnItem.MacroID = menuMac.ElementID;
                    CUITreeNode tn = insertionNode as CUITreeNode;
                    tn.UpdateLabel();

                    return insertionNode;
                }
                return null;
            }

            ButtonItem emptyBtn = null;

            // The tree may not have been loaded yet for this node - force it's loading and expansion
            btnGroupNode.Expand();

            // Only the first BlankLine button is filled; any later blank buttons are left
            // unassigned.
            if (btnGroup != null && btnGroup.ButtonItems != null)
            {
                foreach (ButtonItem btnItem in btnGroup.ButtonItems)
                {
                    if (btnItem.BlankLine)
                    {
                        emptyBtn = btnItem;
                        break;
                    }
                }
            }

            if (emptyBtn != null)  // Look for an empty button, failed to find a free button, make a new one
            {
                emptyBtn.MacroID = menuMac.ElementID;
                // The node is found by its Tag among the group node's children, which are present
                // because of the Expand call above.
                CUITreeNode tn = btnGroupNode.MSTreeView.FindTreeNodeTag(emptyBtn, btnGroupNode.Nodes) as CUITreeNode;
                tn.UpdateLabel();

                return tn;
            }
            else
            {
                // The number is read after the item is constructed: if ButtonItems.Count is 3 at
                // that point, the node is labeled 4. Click groups get a mouse button node, and any
                // other group node gets a tablet button node.
                ButtonItem item = new ButtonItem(btnGroup, menuMac);
                CUITreeNode node = null;
                if (btnGroupNode is CUIMouseClickNode)
                    node = new CUIMouseButtonNode(btnGroup.ButtonItems.Count + 1, item, cui);
                else
                    node = new CUITabletButtonNode(btnGroup.ButtonItems.Count + 1, item, cui);
                btnGroupNode.Nodes.Add(node);
                return node;
            }
        }

        /// <summary>
        /// Copies the dragged button's macro reference into the destination CUI file and assigns it
        /// using the same rules as a command list drop. The result is always null; any new node is
        /// added by updateOrAssignMacro itself.
        /// </summary>
        internal static TreeNode buttonClone(CustomizationSection destCui, ButtonGroup destBtnGroup, CUITreeNode destBtnGrpNode,
                                             CUITreeNode sourceNode, CUITreeNode nodeOver,
                                             MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction,
                                             ref ContainerCloneAction cAction)
        {
            ButtonItem btnItem = sourceNode.Tag as ButtonItem;

            CustomizationSection sourceCui = sourceNode.CUIFile;

            MenuMacro macro = cloneMenuMacro(destCui, btnItem.MenuMacroReference);
            if (macro == null)
            {
                return null;
            }
            updateOrAssignMacro(destCui, destBtnGroup, destBtnGrpNode, macro, nodeOver, noMode);
            return null;
        }

        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode,
                                             ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            return buttonClone(mCUIFile, this.ButtonGroup, this, sourceNode, nodeOver, noMode, ref mAction, ref cAction);
        }

        protected override void addContextMenuItems(ContextMenu cm)
        {
            addEditMenuItem(cm, "CM_NewButton", new EventHandler(newMouseButton_Click));
            addContextMenuDuplicateCopyPaste(cm);
        }

        private void newMouseButton_Click(object sender, EventArgs e)
        {
            OnNewMouseButton();
        }

        internal void OnNewMouseButton()
        {
            // A ButtonItem is constructed for the group and the children are rebuilt. The last
            // node is then scrolled into view, and if a child carries the new item as its Tag,
            // that child is selected.
            ButtonGroup btnGroup = Tag as ButtonGroup;
            ButtonItem item = new ButtonItem(btnGroup);
            rePopulateChildNodes();
            LastNode.EnsureVisible();
            TreeNode node = MSTreeView.FindTreeNodeTag(item, Nodes);
            if (node != null)
            {
                MSTreeView.SelectedNode = node;
            }
        }

        /// <summary>
        /// Only mouse button nodes may be dropped in, and only as children.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes =
                                new DropPlayloadType[] { new DropPlayloadType(typeof(CUIMouseButtonNode), AllowedDropType.Child)
        };
    }

    class CUIMouseButtonNode : CUIItemTreeNode
    {
        /// <summary>
        /// Display number shown in the label, given by the parent at creation; it is kept on the
        /// node, not on the ButtonItem.
        /// </summary>
        private int mIndex;

        public CUIMouseButtonNode(int idx, ButtonItem buttonItem, CustomizationSection cuiFile) 
            : base(cuiFile, buttonItem, NodeTypes.MouseButton, TreeNodeImageIndex.Command, null, false)
        {
            mIndex = idx;
            UpdateLabel();
        }

        /// <summary>
        /// Narrows the base Tag to ButtonItem; a Tag of any other type reads as null.
        /// </summary>
        public new ButtonItem Tag
        {
            get { return base.Tag as ButtonItem; }
            set { base.Tag = value; }
        }

        internal override void UpdateLabel()
        {
            string relevantText;

            MenuMacro macro = null;

            // if its an empty entry, clear the macro
            // and show "None" to indicate this will clear that button
            if (!Tag.BlankLine) // BlankLine == No Assignment
            {
                macro = mCUIFile.getMenuMacro(Tag.MacroID);
            }
            
            // The TV_Button format receives the number and either the macro name or the TV_None
            // text. TV_None is also used when the MacroID resolves to no macro.
            relevantText = LocalResources.GetString("TV_Button");
            if (macro != null && macro.macro != null)
                Text = string.Format(relevantText, mIndex, macro.macro.Name);
            else
            {
                Text = string.Format(relevantText, mIndex, LocalResources.GetString("TV_None"));
            }
        }

        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode,
                                             ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            return parentHandleCloning(sourceNode, nodeOver, noMode, ref mAction, ref cAction);
        }

        internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode,
                                                    MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
        {
            return parentHandleCommandListDrop(cle, insertionNode, noMode, macroAction);
        }

        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            return parentHandleReordering(nodes, insertionNode, insertAfter);
        }

        protected override void addContextMenuItems(ContextMenu cm)
        {
            addEditMenuItem(cm, "CM_ClearAssignment", new EventHandler(clearAssignment_Click));
            addEditMenuItem(cm, "CM_NewButton", new EventHandler(newMouseButton_Click));
            addEditMenuItem(cm, "CM_Delete", new EventHandler(cm_Remove_Click));
            addContextMenuDuplicateCopyPaste(cm);
        }

        protected override bool OnDeleteElement()
        {
            // The item is removed from the parent group only when the group still holds it.
            ButtonGroup btnGrp = Parent.Tag as ButtonGroup;
            if (btnGrp != null && btnGrp.ButtonItems.Contains(Tag))
            {
                btnGrp.ButtonItems.Remove(Tag);
                return true;
            }
            return false;
        }

        private void clearAssignment_Click(object sender, EventArgs e)
        {
            // Clears every selected button, not just this one, by blanking its item and refreshing
            // its label; selected nodes without a ButtonItem are skipped.
            foreach (CUITreeNode node in MSTreeView.GetOrderedSelection())
            {
                ButtonItem btnItem = node.Tag as ButtonItem;
                if (btnItem != null)
                {
                    mCUIFile.BlankButtonItem(btnItem);
                    node.UpdateLabel();
                }
            }

        }

        private void newMouseButton_Click(object sender, EventArgs e)
        {
            // Adding a button is delegated to the parent click group.
            CUIMouseClickNode container = Parent as CUIMouseClickNode;
            container.OnNewMouseButton();
        }

        /// <summary>
        /// Other mouse button nodes may be dropped beside this one as siblings.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes =
                                new DropPlayloadType[] { new DropPlayloadType(typeof(CUIMouseButtonNode), AllowedDropType.Sibling)
        };

    }
}
