/*
 * Supplies the tree nodes for items inside tool panels: toolbar buttons, item separators,
 * controls, and the separator between a panel's upper and lower tool panels. Button nodes find
 * their owning row or panel by walking up the CUI parents, and they hand drops and reordering to
 * the parent node. Deleting an item removes it from the owning tool panel's ToolbarItems and
 * reports whether it was found there. The panel separator's New Row command creates and attaches
 * the lower tool panel the first time; after that, it adds a row to the existing lower tool panel.
 */
using System;
using System.Collections;
using System.Text;
using System.Windows.Forms;

using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Internal.PropertyInspector;

namespace Autodesk.AutoCAD.Customization
{
    #region Panel
    /// <summary>
    /// Tree node for a toolbar button inside a tool panel or flyout; its Tag is the ToolbarButton.
    /// </summary>
    internal class CUIPanelItemNode : CUIItemTreeNode
    {
        public readonly static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[] {};
        
        public CUIPanelItemNode(ToolbarButton tb, CustomizationSection cuiFile) : 
            base(cuiFile, tb, NodeTypes.PanelItem, TreeNodeImageIndex.Command, null, false)
        {
            UpdateLabel();
        }

        /// <summary>
        /// Lets subclasses pass in their own node type, icon and label.
        /// </summary>
        protected CUIPanelItemNode(CustomizationSection cuiFile, object tag, 
            NodeTypes nodeType, TreeNodeImageIndex imageIndex,
            string labelOrResourceId, bool isResourceId) : 
            base (cuiFile, tag, nodeType, imageIndex, labelOrResourceId, isResourceId)
        {
        }

        internal ToolbarButton ToolbarButton
        {
            get { return Tag as ToolbarButton; }
        }

        /// <summary>
        /// Newlines in the button name become spaces so the label stays on one line. Nothing
        /// changes when the Tag isn't a ToolbarButton.
        /// </summary>
        internal override void UpdateLabel()
        {
            if (ToolbarButton != null)
            {
                Text = Util.ReplaceNewLineWithSpace(ToolbarButton.Name);
            }
        }

        /// <summary>
        /// Drag-over feedback is decided by the parent node.
        /// </summary>
        internal override void OnDragOver(DragEventArgs e)
        {
            CUIParent.OnDragOver(e);
        }

        internal override void cm_Paste_Click(object sender, EventArgs e)
        {
            DoPaste(sender, e, true);
        }

        /// <summary>
        /// Inside a flyout, the tool panel comes from the flyout node rather than from the parent's
        /// Tag. Returns true only when the button was found in that panel's ToolbarItems and
        /// removed.
        /// </summary>
        protected override bool OnDeleteElement()
        {
            ToolPanel tp = Parent.Tag as ToolPanel;
            CUIPanelFlyoutNode flyout = Parent as CUIPanelFlyoutNode;
            if (flyout != null)
                tp = flyout.ToolPanel;
            if ((tp != null) && (Tag != null))
            {
                if (tp.ToolbarItems.Contains(ToolbarButton))
                {
                    tp.ToolbarItems.Remove(ToolbarButton);
                    return true;
                }
                return false;
            }
            return false;
        }

        internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode 
            insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction
            macroAction)
        {
            return parentHandleCommandListDrop(cle, insertionNode, noMode, macroAction);
        }

        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode
            insertionNode, bool insertAfter)
        {
            return parentHandleReordering(nodes, insertionNode, insertAfter);
        }

        /// <summary>
        /// Walks up through all ancestors, not just the direct parent, so items nested in flyouts
        /// still find their row. Returns null if no row node is found.
        /// </summary>
        internal CUIPanelRowNode ParentRowNode
        {
            get
            {
                CUITreeNode curNode = CUIParent;
                while (curNode != null)
                {
                    if (curNode is CUIPanelRowNode)
                        return curNode as CUIPanelRowNode;
                    curNode = curNode.CUIParent;
                }
                return null;
            }
        }

        /// <summary>
        /// Uses the same upward walk, stopping at the first panel node; returns null if none is
        /// found.
        /// </summary>
        internal CUIPanelNode ParentPanelNode
        {
            get
            {
                CUITreeNode curNode = CUIParent;
                while (curNode != null)
                {
                    if (curNode is CUIPanelNode)
                        return curNode as CUIPanelNode;
                    curNode = curNode.CUIParent;
                }
                return null;
            }
        }

        protected override void addContextMenuItems(ContextMenu cm)
        {
            addEditMenuItem(cm, "CM_NewPanel", new EventHandler(this.cm_NewPanel_Click));
            addEditMenuItem(cm, "CM_NewRow", new EventHandler(this.appendNewRow));
            // New Flyout is enabled only when the direct parent is a row node and editing is
            // allowed.
            addMenuItem(cm, "CM_NewFlyout", new EventHandler(appendNewFlyout), 
                (CUIParent is CUIPanelRowNode) && (IsEditEnable));
            addEditMenuItem(cm, "CM_AddSeparator", new EventHandler(this.appendPanelItemSeparator));
            addContextMenuRenameDelete(cm, null, new EventHandler(cm_Remove_Click), true);
            addContextMenuDuplicateCopyPaste(cm);
        }

        protected virtual void appendPanelItemSeparator(object sender, System.EventArgs e)
        {
            addPanelItemSeparator(this.CUIParent, this);
        }

        protected virtual void appendNewRow(object sender, System.EventArgs e)
        {
            // Delegates to the nearest row ancestor.
            this.ParentRowNode.insertNewRow(sender, e);
        }

        /// <summary>
        /// The new flyout is scrolled into view and put straight into label editing so it can be
        /// named.
        /// </summary>
        protected virtual void appendNewFlyout(object sender, System.EventArgs e)
        {
            CUIPanelFlyoutNode n = addPanelFlyout(CUIParent, this);
            if (n != null)
            {
                n.EnsureVisible();
                startLabelEdit(n);
            }
        }
    }

    /// <summary>
    /// Separator between items in a panel row. The label is always "--", whatever the
    /// ToolbarButton's name.
    /// </summary>
    internal class CUIPanelItemSeparatorNode : CUIPanelItemNode
    {
        public CUIPanelItemSeparatorNode(ToolbarButton tb, CustomizationSection cuiFile): base(cuiFile, tb, NodeTypes.PanelItemSeparator, 
			TreeNodeImageIndex.Command, "--", false)
        { }

        internal override void UpdateLabel()
        {
            Text = "--";
        }
    }

    /// <summary>
    /// Node marking the split between a panel's upper and lower tool panels. It has no Tag, and its
    /// deletion always returns false.
    /// </summary>
    internal class CUIPanelSeparatorNode : CUIItemTreeNode
    {
        public CUIPanelSeparatorNode(CustomizationSection cuiFile) :
            base(cuiFile, null, NodeTypes.PanelSeparator, TreeNodeImageIndex.NoIcon, null, false)
        {
            Text = LocalResources.GetString("TV_PanelSeparator");
        }
        protected override bool OnDeleteElement()
        {
            return false;
        }
        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            return parentHandleReordering(nodes, insertionNode, insertAfter);
        }
        protected override void addContextMenuItems(ContextMenu cm)
        {
            addEditMenuItem(cm, "CM_NewPanel", new EventHandler(cm_NewPanel_Click));
            addEditMenuItem(cm, "CM_NewRow", new EventHandler(this.appendNewRow));
        }

        /// <summary>
        /// The parent's Tag is the Panel. If the panel has no lower tool panel yet, one is created
        /// in the file's menu group and linked to the panel at the lower position through a new
        /// ToolPanelRef; a row node for it is then added under the panel node and selected.
        /// Otherwise, a row is added to the existing lower tool panel. Both paths pass the upper
        /// tool panel's row count.
        /// </summary>
        internal void appendNewRow(object sender, System.EventArgs e)
        {
            Panel p = Parent.Tag as Panel;
            ToolPanel lowerTP = p.LowerToolPanel;
            if (lowerTP == null)
            {
                // No rows below, create them.
                lowerTP = new ToolPanel(mCUIFile.MenuGroup);
                new ToolPanelRef(lowerTP, p, PanelPosition.kLower);

                MultiSelectTreeview sTV = MSTreeView;
                CUITreeNode pNode = CUIParent;
                pNode.Nodes.Add(new CUIPanelRowNode(1, p.UpperToolPanel.Rows, mCUIFile, lowerTP, false));
                TreeNode findNode = sTV.FindTreeNodeTag(lowerTP, pNode.Nodes);
                findNode.EnsureVisible();
                sTV.SelectedNode = findNode;
            }
            else
                addPanelRow(lowerTP, Parent as CUIPanelNode, 
                    p.UpperToolPanel.Rows, false, p.UpperToolPanel.Rows);
        }
    }

    /// <summary>
    /// Tree node for a toolbar control in a tool panel; its Tag is the ToolbarControl.
    /// </summary>
    internal class CUIPanelControlNode : CUIPanelItemNode
    {
        public CUIPanelControlNode(ToolbarControl tc, CustomizationSection cuiFile) :
            base(cuiFile, tc, NodeTypes.PanelControlItem, TreeNodeImageIndex.Command, null, false)
        {
            UpdateLabel();
        }

        internal ToolbarControl PanelControl
        {
            get { return Tag as ToolbarControl; }
        }

        internal override void UpdateLabel()
        {
            // The label text is the resource looked up under "PROP_Value_" plus the name of the
            // control's ControlType.
            Text = LocalResources.GetString("PROP_Value_" + PanelControl.ControlType.ToString());
        }

        /// <summary>
        /// Looks for the tool panel only in the parent's Tag. Returns true only when the control
        /// was found in that panel's ToolbarItems and removed.
        /// </summary>
        protected override bool OnDeleteElement()
        {
            ToolPanel tp = Parent.Tag as ToolPanel;
            if ((tp != null) && (Tag != null))
            {
                if (tp.ToolbarItems.Contains(PanelControl))
                {
                    tp.ToolbarItems.Remove(PanelControl);
                    return true;
                }
                return false;
            }
            return false;
        }
    }
    #endregion
}
