/*
 * Builds the tree node for a ribbon split button, which can sit in a row, a fold panel or a Quick
 * Access toolbar. Its first child is the primary-command node, and the other children mirror the
 * split button's Items. The node subscribes to the model's Modified event and rebuilds those
 * children whenever it fires. A command-list drop onto the middle of the node appends a command
 * button, and drops above or below it go to the parent container. CloneOrMoveNodes copies command
 * buttons and separators for both clone and move, deleting the source item from its old container
 * when moving.
 */
using Autodesk.AutoCAD.Interop;
using System;
using System.Collections.Generic;
using System.Collections;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Represents a CUI Ribbon SplitButton node.
    /// </summary>
    internal class CUIRibbonSplitButtonNode : CUIRibbonItemNode
    {
        #region Create CUIRibbonSplitButtonNode
        public CUIRibbonSplitButtonNode(RibbonSplitButton splitButton, CustomizationSection cuiFile)
            : base(cuiFile, splitButton, NodeTypes.RibbonFlyout, TreeNodeImageIndex.RibbonFlyout, null, false)
        {
            UpdateLabel();
            Nodes.Add(new CUIRibbonSplitButtonCommandNode(SplitButton.Command, CUIFile));

            // Every Modified notification from the model triggers a full rebuild of the child
            // nodes.
            splitButton.Modified += new EventHandler(SplitButton_Modified);
        }
        #endregion

        internal RibbonSplitButton SplitButton
        {
            get { return this.Tag as RibbonSplitButton; }
        }

        protected override bool OnDeleteElement()
        {
            // Parent types are tested in the order row, fold panel, QAT toolbar. With any other
            // parent, or a null model, nothing is removed, but true is returned.
            CUIRibbonFoldPanelNode panel = Parent as CUIRibbonFoldPanelNode;
            CUIRibbonRowNode row         = Parent as CUIRibbonRowNode;
            CUIQATToolbarNode toolbar    = Parent as CUIQATToolbarNode;

            if (row != null && row.Row != null)
            {
                row.Row.Items.Remove(SplitButton);
            }
            else if (panel != null && panel.FoldPanel != null)
            {
                panel.FoldPanel.Items.Remove(SplitButton);
            }
            else if (toolbar != null && toolbar.QATToolbar != null)
            {
                toolbar.QATToolbar.RibbonItems.Remove(SplitButton);
            }
            return true;
        }

        protected override void setNewName(string name)
        {
            SplitButton.Text = name;
        }

        internal override void UpdateLabel()
        {
            if (SplitButton != null)
            {
                // setNewName also writes Text, so the label and the rename target are the same
                // field; line breaks are shown as spaces.
                Text = SplitButton.Text.ReplaceNewLineWithSpace();
            }
        }

        internal override void PopulateChildNodes()
        {
            if (SplitButton == null)
                return;
            // Clear empties the collection, so the count check below is always true and the
            // primary-command node is recreated as the first child on every rebuild.
            Nodes.Clear();

            if (Nodes.Count == 0)
            {
                Nodes.Add(new CUIRibbonSplitButtonCommandNode(SplitButton.Command, CUIFile));
            }
            foreach (RibbonItem item in SplitButton.Items)
            {
                if (item != null)
                {
                    // Null items, and items for which Create returns null, get no node.
                    CUIRibbonContainerTreeNode node = CUIRibbonItemNode.Create(CUIFile, item);
                    if (node != null)
                    {
                        Nodes.Add(node);
                    }
                }
            }
        }

        void SplitButton_Modified(object sender, EventArgs e)
        {
            PopulateChildNodes();
        }

        protected override void addContextMenuItems(ContextMenu cm)
        {
            // Under a QAT toolbar the menu offers a QAT separator, a new toolbar and a new
            // dropdown; elsewhere it offers only a ribbon separator. Rename and Remove follow,
            // with the last argument true.
            if (Parent is CUIQATToolbarNode)
            {
                addEditMenuItem(cm, "CM_InsertSeparator", new EventHandler(appendQATToolbarItemSeparator));
                addEditMenuItem(cm, "CM_New_QuickAccessToolbar", new EventHandler(cm_NewQATToolbar_Click));
                addEditMenuItem(cm, "CM_NewDropdown", new EventHandler(appendQATToolbarNewFlyout));
            }
            else
            {
                addEditMenuItem(cm, "CM_InsertSeparator", new EventHandler(appendRibbonItemSeparator));
            }
            addContextMenuRenameDelete(cm,
                new EventHandler(cm_Rename_Click),
                new EventHandler(cm_Remove_Click),
                true);

            addContextMenuDuplicateCopyPaste(cm);
        }

        private void appendQATToolbarItemSeparator(object sender, EventArgs e)
        {
            // The new separator is positioned relative to LastNode, this node's last child.
            addQATToolbarItemSeparator(this, LastNode);
        }

        internal override void cm_Rename_Click(object sender, EventArgs e)
        {
            startLabelEdit(this);
        }

        protected override void cm_Remove_Click(object sender, EventArgs e)
        {
            MSTreeView.RemoveSelectedNodes(true, false);
        }

        internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
        {
            // Top and Bottom drops are placed relative to this split button, so the parent
            // container handles them with this node as the insertion point.
            if (noMode != MultiSelectTreeview.NodeOverMode.Middle)
            {
                return (Parent as CUIContainerTreeNode).OnCommandListDrop(cle, this, noMode, macroAction);
            }
            // Controls are refused. A macro becomes a new RibbonCommandButton owned by this split
            // button and appended to the end of Items.
            if (cle.Source == CommandList.kControl || cle.IsRibbonControl)
                return null;

            MenuMacro menuMacro = cle.MenuMacro;

            if (menuMacro == null)
                return null;

            MultiSelectTreeview mstv = TreeView as MultiSelectTreeview;
            RibbonSplitButton splitButton = SplitButton;

            RibbonCommandButton newItem = new RibbonCommandButton(splitButton);
            newItem.CopyFrom(menuMacro.macro);
            splitButton.Items.Add(newItem);

            // The returned node is looked up by tag among this node's children rather than created
            // here; the result is null if no child carries the new item.
            return mstv.FindTreeNodeTag(newItem, Nodes) as TreeNode;
        }

        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            // Dropping before a sibling split button is reordered by the parent; dropping after
            // one falls through to the cases below.
            if (insertionNode.GetType() == GetType() && insertAfter == false)
            {
                return parentHandleReordering(nodes, insertionNode, insertAfter);
            }

            CUIRibbonSplitButtonCommandNode node = insertionNode as CUIRibbonSplitButtonCommandNode;

            // Dropping onto the primary-command node copies exactly one dragged button item into
            // the primary command. Any other count or type changes nothing, and the dragged items
            // stay where they were.
            if (node != null)
            {
                RibbonSplitButtonCommand command = node.Tag as RibbonSplitButtonCommand;

                if (nodes != null && nodes.Count == 1)
                {
                    if (nodes[0] is RibbonCommandButton || nodes[0] is RibbonButton)
                        command.CopyFrom(nodes[0] as RibbonItem);
                }

                return Nodes;
            }
            
            // A drop on one of this node's own children reorders Items. A drop anywhere else
            // brings the items in with moving set to true.
            if (Nodes.Contains(insertionNode))
            {
                return ReOrderingNodes(SplitButton.Items, nodes, insertionNode, insertAfter);
            }
            else
            {
                CloneOrMoveNodes(nodes, insertionNode, insertAfter, true);
            }

            return Nodes;
        }

        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            // Only command-button and separator nodes are accepted. The source's model item is
            // wrapped in a list; Bottom means insert after, and the item is moved rather than
            // copied while the tree is dragging.
            if (sourceNode == null || !(sourceNode is CUIRibbonCommandButtonNode) && !(sourceNode is CUIRibbonItemSeparatorNode))
            {
                return null;
            }

            ArrayList list = new ArrayList();
            list.Add(sourceNode.Tag);
            return CloneOrMoveNodes(list, this, noMode == MultiSelectTreeview.NodeOverMode.Bottom, MSTreeView.IsDragging);
        }

        CustomizationElement CloneOrMoveNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter, bool moving)
        {
            RibbonItem newItem = null;

            // Every item must be a command button or a separator, and a single other item aborts
            // the whole call. An empty list also returns null, because the flag stays false.
            bool cloneingAllowed = false;
            foreach (object o in nodes)
            {
                cloneingAllowed = (o is RibbonCommandButton || o is RibbonSeparator);
                if (!cloneingAllowed)
                    break;
            }
            if (!cloneingAllowed)
                return newItem;

            MultiSelectTreeview mstv = TreeView as MultiSelectTreeview;
            foreach (object o in nodes)
            {
                RibbonItem item = o as RibbonItem;

                if (item == null)
                    continue;


                // Each copy is created with this split button as its parent and then filled by
                // CopyFrom.
                if (item is RibbonCommandButton)
                {
                    newItem = new RibbonCommandButton(SplitButton);
                }
                else if (item is RibbonSeparator)
                {
                    newItem = new RibbonSeparator(SplitButton);
                }
                if (newItem != null)
                {
                    newItem.CopyFrom(item);

                    // Dropping on this node appends the copy. Dropping on a node whose element is
                    // in the container collection takes the position from IndexOf by element ID:
                    // inserting before index 3 gives 2, while index 1 stays 1 and inserting after
                    // leaves 3 unchanged.
                    if (insertionNode == this)
                    {
                        SplitButton.Items.Add(newItem);
                    }
                    else if ((SplitButton.ContainerCollection.Contains(insertionNode.Tag as CustomizationElement)))
                    {
                        CustomizationElement ce = insertionNode.Tag as CustomizationElement;
                        int index = SplitButton.ContainerCollection.IndexOf(ce.ElementID);

                        if (insertAfter == false && index > 1)
                            index--;
                        SplitButton.Items.Insert(index, newItem);
                    }
                }

                // When moving, the original is removed from its container by element ID, and that
                // container's node, searched from the tree's root nodes, is rebuilt.
                if (moving && item.Parent != null && item.Parent is ICustomizationContainer)
                {
                    ICustomizationContainer parent = item.Parent as ICustomizationContainer;
                    parent.ContainerCollection.RemoveAt(parent.ContainerCollection.IndexOf(item.ElementID));

                    CUITreeNode node = mstv.FindTreeNodeTag(item.Parent, (mstv.Nodes)) as CUITreeNode;
                    if (node != null)
                        node.rePopulateChildNodes();
                }

            }
            // After all items, this node is rebuilt and the split button marked modified. The
            // return value is the last copy made, or null.
            rePopulateChildNodes();
            SplitButton.SetIsModified();
            return newItem;
        }

        /// <summary>
        /// Command buttons and separators are allowed as both child and sibling; all other item
        /// kinds only as siblings.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
            {
                    new DropPlayloadType (typeof(CUIRibbonCommandButtonNode), AllowedDropType.Both),
                    new DropPlayloadType (typeof(CUIRibbonItemSeparatorNode), AllowedDropType.Both),
                    new DropPlayloadType (typeof(CUIRibbonSplitButtonNode), AllowedDropType.Sibling),
                    new DropPlayloadType (typeof(CUIRibbonControlNode), AllowedDropType.Sibling),
                    new DropPlayloadType (typeof(CUIRibbonButtonNode), AllowedDropType.Sibling),
                    new DropPlayloadType (typeof(CUIRibbonRowPanelNode), AllowedDropType.Sibling),
                    new DropPlayloadType (typeof(CUIRibbonToggleButtonNode), AllowedDropType.Sibling),
                    new DropPlayloadType (typeof(CUIRibbonDataBoundDropDownNode), AllowedDropType.Sibling)

            };
    }
}
