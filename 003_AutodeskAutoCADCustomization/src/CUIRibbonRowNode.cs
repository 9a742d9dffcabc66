using System;
using System.Collections.Generic;
using System.Text;

using System.Windows.Forms;
using Autodesk.Windows;

using Autodesk.AutoCAD.Ribbon;
using Autodesk.AutoCAD.Internal.Windows;
using System.IO;
using System.Collections;
using Autodesk.AutoCAD.Internal;


namespace Autodesk.AutoCAD.Customization
{
    //
    // Summary:
    //     This class represents the CUIRibbonRowNode tree node which hold the underlying RibbonRow.
    //
    //
    internal class CUIRibbonRowNode : CUIRibbonContainerTreeNode
    {
        //
        // Summary:
        //     Allowed drops on the CUIRibbon Tree
        //
        public static new DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[] { new DropPlayloadType(typeof(CUIRibbonRowNode), AllowedDropType.Sibling),
                                                                                                new DropPlayloadType(typeof(CUIRibbonRowPanelNode), AllowedDropType.Child),
                                                                                                new DropPlayloadType(typeof(CUIRibbonFoldPanelNode), AllowedDropType.Child),                                                                                               
                                                                                                new DropPlayloadType(typeof(CUIRibbonCommandButtonNode), AllowedDropType.Child),
                                                                                                new DropPlayloadType(typeof(CUIRibbonButtonNode), AllowedDropType.Child),
                                                                                                new DropPlayloadType(typeof(CUIRibbonToggleButtonNode), AllowedDropType.Child),
                                                                                                new DropPlayloadType(typeof(CUIRibbonDataBoundDropDownNode), AllowedDropType.Child),
                                                                                                new DropPlayloadType(typeof(CUIRibbonControlNode), AllowedDropType.Child),
                                                                                                new DropPlayloadType(typeof(CUIRibbonSplitButtonNode), AllowedDropType.Child),
                                                                                                new DropPlayloadType(typeof(CUIRibbonItemSeparatorNode), AllowedDropType.Child),
                                                                                                new DropPlayloadType(typeof(CUIRibbonPanelSlideoutSeparatorNode), AllowedDropType.Sibling)};

        //
        // Summary:
        //     Ribbon Row Node constructor. This function is called to create new row
        //     nodes during Row MenuTagElement object deserialization.
        //
        // Parameters:
        //   row:
        //     Ribbon Row item.
        //
        //   cuiFile:
        //     customization section
        public CUIRibbonRowNode(RibbonRow row, CustomizationSection cuiFile)
            : base(cuiFile, row, NodeTypes.RibbonRow, TreeNodeImageIndex.RibbonRow, null /* we don't have SearchNodeHelperFunc defined for this node */, false)
        {
        }

        //
        // Summary:
        //     Holds the underlying RibbonRow node of the CUIRibbonRowNode tree node.
        //
        internal RibbonRow Row
        {
            get { return this.Tag as RibbonRow; }
        }

        //
        // Summary:
        //     Overriden. Called when re-ordering purposes.
        //
        // Parameters:
        //   nodes:
        //     list of nodes to re-order
        //
        //   insertionNode:
        //     insertion node - node after or before the nodes list is to be added
        //
        //   insertAfter:
        //     flag specifying whether the nodes list needs to inserted after or before the insertionNode
        //
        // Returns:
        //     returns the collection of tree nodes controling the tree structure of the underlying node.
        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            // A sibling row as the target means the reorder belongs to the parent.
            if (insertionNode.GetType() == this.GetType())
            {
                return parentHandleReordering(nodes, insertionNode, insertAfter);
            }
            ReOrderingNodes(this.Row.Items, nodes, insertionNode, insertAfter);
            rePopulateChildNodes();
            this.Row.SetIsModified();
            return this.Nodes;
        }

        //
        // Summary:
        //     Overriden. Called to initialize/populate child nodes of this node. PopulateChildNodes
        //     is generally called from PropertiesForm when the EditElementContents method is called
        //     to edit the node.
        //
        internal override void PopulateChildNodes()
        {
            // Fold panels and sub-panels share a single counter starting at 1: a fold panel
            // followed by a row panel are labelled 1 and 2.
            int subPanelCount = 1;
            // go through all ribbon item, depending on type creates the new node, populates the child nodes
            foreach (RibbonItem ri in ((System.Collections.CollectionBase)this.Row.Items))
            {
                if (ri == null)
                {
                    continue;
                }
                CUIRibbonContainerTreeNode itemNode = CUIRibbonItemNode.Create(this.CUIFile, ri);
                if (itemNode != null)
                {
                    if (itemNode is CUIRibbonFoldPanelNode)
                    {
                        // The resource string is a format string with a placeholder for the
                        // number, unlike the sub-panel label, which has the number appended.
                        itemNode.Text = String.Format(LocalResources.GetString("TV_FoldPanel"), subPanelCount++);
                    }
                    else if (itemNode is CUIRibbonRowPanelNode)
                    {
                        itemNode.Text = LocalResources.GetString("TV_Sub_Panel") + subPanelCount++;
                    }
                    itemNode.PopulateChildNodes();
                    Nodes.Add(itemNode);
                }
            }
        }

        //
        // Summary:
        //     Overriden. Called to determine if paste is allowed on the tree node.
        //     Some tree nodes may want to restrict pasting (say for example context menu node).
        //
        // Returns:
        //     returns true if paste is allowed or false otherwise.
        internal override bool IsPasteAllowed()
        {
            // Paste is allowed only into top-level rows, those directly under the panel source.
            if (!(this.Parent is CUIRibbonPanelSourceNode))
            {
                return false;
            }
            return base.IsPasteAllowed();
        }


        //
        // Summary:
        //     Overriden. Called to duplicate source node and add it to this node.
        //
        // Parameters:
        //
        //   sourceNode:
        //     source node to copy from.
        //
        //   nodeOver:
        //     node under which the drop occured.
        //
        //   noMode:
        //     node over drop mode
        //
        // Returns:
        //     returns the underlying new created object which was duplicated/added on this node.
        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            CUIRibbonRowNode targetRow = this;
            CUIRibbonContainerTreeNode sourceContainer = sourceNode as CUIRibbonContainerTreeNode;
            // Only a null source can trigger this; this is never null.
            if (targetRow == null || sourceContainer == null)
            {
                return null;
            }


            //Implement paste restriction - NOTE: not probably the right place to keep this
            //check as we don't have any restrictions in other places.
            if (this.Parent is CUIRibbonRowPanelNode && sourceNode is CUIRibbonRowPanelNode)
            {
                return null;
            }

            // create new item (clone), attach it to the root
            RibbonItem newItem = (RibbonItem)Activator.CreateInstance(sourceContainer.Item.GetType(), true);
            newItem.Parent = this.CUIFile.MenuGroup;
            newItem.CopyFrom(sourceContainer.Item);


            // get existing ribbon item
            CUIRibbonItemNode refExistingItemNode = nodeOver as CUIRibbonItemNode;

            // insertion index
            int insertionItemIndex = -1;
            int insertionNodeIndex = -1;
            if (refExistingItemNode != null && refExistingItemNode.Item != null)
            {
                insertionItemIndex = this.Row.Items.IndexOf(refExistingItemNode.Item);
                insertionNodeIndex = targetRow.Nodes.IndexOf(nodeOver);
            }

            //Add the child nodes to the originating row. Ribbon's element
            //class will also take care of creating the element node.
            CUIRibbonContainerTreeNode elementNode = CUIRibbonItemNode.Create(this.CUIFile, newItem);

            // Middle, or a target that was not found, appends; the model and the node lists are
            // kept at matching positions.
            if (noMode == MultiSelectTreeview.NodeOverMode.Middle ||
                insertionItemIndex == -1 || insertionNodeIndex == -1)
            {
                this.Row.Items.Add(newItem);
                targetRow.Nodes.Add(elementNode);
            }
            else if (noMode == MultiSelectTreeview.NodeOverMode.Top)
            {
                this.Row.Items.Insert(insertionItemIndex, newItem);
                targetRow.Nodes.Insert(insertionNodeIndex, elementNode);
            }
            else
            {
                this.Row.Items.Insert(insertionItemIndex + 1, newItem);
                targetRow.Nodes.Insert(insertionNodeIndex + 1, elementNode);
            }


            this.Row.SetIsModified();
            return newItem;
        }

        //
        // Summary:
        //     Overriden. Called by CUI infrastructure when mouse moves over this
        //     node during a drag & drop operation.
        //
        // Parameters:
        //   e:
        //     DragEventArgs
        //
        internal override void OnDragOver(DragEventArgs e)
        {
            // support dragging command list entries from the command list onto the CUI tree
            CommandList cmdList = (CommandList)e.Data.GetData(typeof(CommandList));
            // Only macros and ribbon controls can be dropped; one entry of another kind refuses
            // the whole drop.
            if (cmdList != null && cmdList.Count > 0)
            {
                //Only supporting Ribbon Control entries and macros now
                foreach (CommandListEntry cle in cmdList)
                {
                    if (!cle.isMenuMacro && !cle.IsRibbonControl)
                    {
                        e.Effect = DragDropEffects.None;
                        break;
                    }
                }
            }
            else
            {
                base.OnDragOver(e);
                if (e.Effect != DragDropEffects.None)
                {
                    //We don't want people dragging the toplevel row panel 
                    //into a row panel

                    MultiSelectTreeview.DragDropNodes packagedDragNodes =
                        e.Data.GetData(typeof(MultiSelectTreeview.DragDropNodes))
                        as MultiSelectTreeview.DragDropNodes;

                    // A row panel node may be dropped only onto a top-level row.
                    if (packagedDragNodes != null && packagedDragNodes.PointOfDrag.GetType() == typeof(CUIRibbonRowPanelNode) && !(this.Parent is CUIRibbonPanelSourceNode))
                    {
                        e.Effect = DragDropEffects.None;
                    }
                }
            }
        }


        //
        // Summary:
        //     Called when drop occurs on a ribbon element
        //
        // Parameters:
        //   cui:
        //     CUI customization section
        //
        //   ribbonElement:
        //     Parent ribbon element on which the drop occured.
        //
        //   ribbonElementNode:
        //     Parent ribbon element node which contains the children and should include the result of the drop
        //
        //   insertionNode:
        //     Node in ribbonElementNode where the drop occured
        //
        //   macroAction:
        //     clone action taken on the drop
        //
        internal static TreeNode CommandListDrop(CustomizationSection cui, RibbonItem ribbonElement, TreeNode ribbonElementNode, CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
        {
            RibbonItem newItem = null;
            if (cle.IsRibbonControl)
            {
                // An unknown control UID yields null, and the drop is refused.
                newItem = CUIRibbonContainerTreeNode.GetRibbonControl(ribbonElement, cle.Uid);
                if (newItem == null)
                {
                    return null;
                }
                // The display name is preferred, falling back to the command name when it is null.
                newItem.Text = cle.CommandDisplayName == null ? cle.CommandName : cle.CommandDisplayName;
                newItem.Id = cle.Uid;
            }
            else
            {
                MenuMacro mmacro = cle.MenuMacro;
                if (mmacro == null)
                    return null;
                RibbonCommandButton newCommandButton = new RibbonCommandButton(ribbonElement);
                newCommandButton.CopyFrom(mmacro.macro);
                newItem = newCommandButton;
            }

            if (newItem == null) return null;

            // An insertion node that is not Top asks for the position after it.
            TreeNode ribbonInsertionNode = getInsertionNode(insertionNode, !(noMode == MultiSelectTreeview.NodeOverMode.Top));
            if (ribbonInsertionNode == null && insertionNode == null && noMode == MultiSelectTreeview.NodeOverMode.Top)
                ribbonInsertionNode = ribbonElementNode.FirstNode;
            // With no insertion node, Top inserts at 0 and anything else appends: with 3 children
            // the index is 3.
            int ribbonInsertionIndex = ribbonInsertionNode != null ? ribbonInsertionNode.Index : noMode == MultiSelectTreeview.NodeOverMode.Top ? 0 : ribbonElementNode.Nodes.Count;

            //Insert this as a child of the current node
            //The context node will have to be a row - perhaps this can be generalized
            //later to a "dockpanel" or something more generic
            if (ribbonElement is RibbonRow)
            {
                var row = ribbonElement as RibbonRow;
                row.Items.Insert(ribbonInsertionIndex, newItem);
            }
            else if (ribbonElement is RibbonFoldPanel)
            {
                var foldPanel = ribbonElement as RibbonFoldPanel;
                foldPanel.Items.Insert(ribbonInsertionIndex, newItem);
            }
            else if (ribbonElement is RibbonSplitButton)
            {
                // Split buttons insert one slot earlier, clamped at 0: index 2 becomes 1, and
                // index 0 stays 0.
                ribbonInsertionIndex = ribbonInsertionIndex > 0 ? ribbonInsertionIndex - 1 : 0;
                RibbonSplitButton splitButton = ribbonElement as RibbonSplitButton;
                splitButton.Items.Insert(ribbonInsertionIndex, newItem);

                //Return after the tree was rebuilt and the TreeNode for newItem is available
                return ((ribbonElementNode.TreeView as MultiSelectTreeview).FindTreeNodeTag(newItem, ribbonElementNode.Nodes));
            }
            else
            {
                // Any other parent type gets no insertion, and the drop returns null.
                return null;
            }
            TreeNode newNode = CUIRibbonItemNode.Create(cui, newItem);
            // The node goes in at the same index as the model item, so both lists must already
            // agree.
            ribbonElementNode.Nodes.Insert(ribbonInsertionIndex, newNode);
            //Even though we already have the node, this is necessary for the rest of the processes
            //to be able to do its job
            var tView = ribbonElementNode.TreeView as MultiSelectTreeview;
            // The node is looked up by tag again so that callers receive the node as the tree view
            // tracks it.
            return (tView.FindTreeNodeTag(newItem, ribbonElementNode.Nodes));
        }


        //
        // Summary:
        //     Called when drop occurs on the row node in the customization tree.
        //
        // Parameters:
        //   cle:
        //     command list entry on which the drop occured.
        //
        //   insertionNode:
        //     Node in ribbonElementNode where the drop occured
        //
        //   noMode:
        //     node over drop mode which indicates insertion
        //
        //   macroAction:
        //     clone action taken on the drop
        internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
        {
            if (!cle.isMenuMacro && !cle.IsRibbonControl)
            {
                return null;
            }
            return CommandListDrop(mCUIFile, Tag as RibbonItem, this, cle, noMode == MultiSelectTreeview.NodeOverMode.Middle ? getLastNode(this) : null, noMode, macroAction);
        }


        //
        // Summary:
        //     Overriden. Called by context menu to append context menu specific
        //     to the current tree view node
        //
        // Parameters:
        //   cm:
        //     Parent menu to which the items are appended.
        //
        protected override void addContextMenuItems(ContextMenu cm)
        {
            //Only allow directly under the panel source
            bool allowPanelAdd = this.Parent is CUIRibbonPanelSourceNode;

            addMenuItemSeparator(cm);
            addEditMenuItem(cm, "CM_NewPanel", new System.EventHandler(this.cm_NewRibbonPanel_Click));
            addEditMenuItem(cm, "CM_NewRow", new System.EventHandler(this.cm_NewRibbonRow_Click));
            // Sub-panels and fold panels can be added only under top-level rows.
            addMenuItem(cm, "CM_NewSub_Panel", new System.EventHandler(this.cm_NewRibbonSubPanel_Click), allowPanelAdd);
            addMenuItem(cm, "CM_NewFoldPanel", new System.EventHandler(this.cm_NewFoldPanel_Click), allowPanelAdd);
            addEditMenuItem(cm, "CM_NewDropdown", new System.EventHandler(this.appendRibbonNewFlyout));

            addEditMenuItem(cm, "CM_AddSeparator", new System.EventHandler(this.appendRibbonItemSeparator));
            addContextMenuRenameDelete(cm, null, new System.EventHandler(this.cm_Remove_Click), false);
            addContextMenuDuplicateCopyPaste(cm);
        }


        //
        // Summary:
        //     Called when "Remove" button is clicked on the context menu.
        //
        // Parameters:
        //   sender:
        //     event sender
        //
        //   e:
        //     Event Args
        protected override void cm_Remove_Click(object sender, EventArgs e)
        {
            MSTreeView.RemoveSelectedNodes(true, false);
        }


        //
        // Summary:
        //     Called when New RibbonFoldPanel button is clicked on the context menu
        //
        // Parameters:
        //   sender:
        //     event sender
        //
        //   e:
        //     event args
        protected virtual void cm_NewFoldPanel_Click(object sender, EventArgs e)
        {
            CUIRibbonFoldPanelNode node = CreateNewRibbonFoldPanel();
            if (node != null)
                node.EnsureVisible();
        }

        //
        // Summary:
        //     Overriden. Called to delete underlying element.
        //
        // Returns:
        //     returns true if deletion succeeds or false otherwise.
        protected override bool OnDeleteElement()
        {
            // Deletion detaches the row from whichever of the three known parents holds it; any
            // other parent still returns true without detaching.
            if (this.Row == null)
                return false;
            if (this.Parent is CUIRibbonPanelSourceNode)
            {
                CUIRibbonPanelSourceNode parentPanel = this.Parent as CUIRibbonPanelSourceNode;
                parentPanel.PanelSource.Items.Remove(this.Row);
            }
            else if (this.Parent is CUIRibbonRowPanelNode)
            {
                CUIRibbonRowPanelNode parentRowPanel = this.Parent as CUIRibbonRowPanelNode;
                parentRowPanel.RowPanel.Items.Remove(this.Row);
            }
            else if (this.Parent is CUIRibbonSplitButtonNode)
            {
                CUIRibbonSplitButtonNode parentSplitButton = this.Parent as CUIRibbonSplitButtonNode;
                parentSplitButton.SplitButton.Items.Remove(this.Row);
            }
            return true;
        }
    }
}
