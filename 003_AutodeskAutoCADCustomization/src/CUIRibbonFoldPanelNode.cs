using System;
using System.Windows.Forms;
using Autodesk.Windows;

using Autodesk.AutoCAD.Ribbon;
using Autodesk.AutoCAD.Internal;
using Autodesk.AutoCAD.Internal.Windows;
using System.Collections.Generic;
using System.Reflection;

namespace Autodesk.AutoCAD.Customization
{
    //
    // Summary:
    //     This class represents the CUIRibbonFoldPanelNode tree node which hold the underlying RibbonFoldPanel.
    //
    //
    internal class CUIRibbonFoldPanelNode : CUIRibbonContainerTreeNode
    {
        //
        // Summary:
        //     Allowed drops on the CUIRibbon Tree
        //
        public static new DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[] { new DropPlayloadType(typeof(CUIRibbonButtonNode), AllowedDropType.Child), new DropPlayloadType(typeof(CUIRibbonCommandButtonNode), AllowedDropType.Child), new DropPlayloadType(typeof(CUIRibbonSplitButtonNode), AllowedDropType.Child), new DropPlayloadType(typeof(CUIRibbonDataBoundDropDownNode), AllowedDropType.Child), new DropPlayloadType(typeof(CUIRibbonToggleButtonNode), AllowedDropType.Child) };

        //
        // Summary:
        //     Checks whether the specified Tree Node is a valid type which can be accepted as
        //     a child for a fold panel node.
        //
        // Parameters:
        //   childNode:
        //     child node whose type is being verified.
        //
        // Returns:
        //     returns true if node is acceptable or false otherwise.
        public static bool IsValidChildType(TreeNode childNode)
        {
            // This list must stay in step with AllowedDragDropPayLoadTypes and with
            // IsValidRibbonControlType, or paste and drag-drop will disagree about what a fold
            // panel may hold.
            if (childNode is CUIRibbonButtonNode || childNode is CUIRibbonCommandButtonNode || childNode is CUIRibbonSplitButtonNode || childNode is CUIRibbonDataBoundDropDownNode || childNode is CUIRibbonToggleButtonNode)
                return true;
            // A null node is not any of these types, so null input returns false here.
            return false;
        }

        //
        // Summary:
        //     Verifies that the given UID is a valid component of the ribbon
        //
        // Parameters:
        //   uid:
        //	  UID of the the ribbon control
        //
        // Returns:
        //     returns true if node is acceptable or false otherwise.
        static private bool IsValidRibbonControlType(string uid)
        {
            // An unknown UID yields null and is refused rather than treated as a valid control.
            Autodesk.Windows.RibbonItem newItem = RibbonContent.GetRibbonControl(uid);
            if (newItem == null)
            {
                return false;
            }
            // RibbonToggleButton is tested before RibbonButton only for readability; the result is
            // the same in any order because all four are accepted.
            return newItem is Autodesk.Windows.RibbonToggleButton || newItem is Autodesk.Windows.RibbonButton ||
                newItem is Autodesk.Windows.RibbonSplitButton || newItem is Autodesk.AutoCAD.Ribbon.RibbonDataBoundDropDown;
        }

        //
        // Summary:
        //     Checks whether specified child node is acceptable by the current parent node.
        //
        // Parameters:
        //   childNode:
        //     child node whose type is being verified.
        //
        // Returns:
        //     returns true if node is acceptable or false otherwise.
        protected override bool IsChildAcceptableByParent(TreeNode childNode)
        {
            return IsValidChildType(childNode);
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
            bool pasteAllowed = true;
            // Every copied item must pass; a single unacceptable item refuses the whole paste.
            foreach (object copiedItem in MainForm.mainTab.mCopiedItems)
            {
                // Null entries in the copied list are skipped rather than refusing the paste.
                if (copiedItem == null)
                    continue;

                // Command list entries are checked before the tree node test because they are not
                // TreeNodes and would otherwise fail IsValidChildType.
                CommandListEntry cle = copiedItem as CommandListEntry;
                if (cle != null)
                {
                    // Macros become command buttons on drop, so they are acceptable children.
                    if (cle.isMenuMacro)
                    {
                        continue;
                    }
                    pasteAllowed = false;
                    break;
                }

                // A non-TreeNode that is not a CommandListEntry becomes null here and so refuses
                // the paste.
                if (!IsValidChildType(copiedItem as TreeNode))
                {
                    pasteAllowed = false;
                    break;
                }
            }
            // Even a valid clipboard is refused when the node is not editable.
            return pasteAllowed && this.IsEditEnable;
        }


        internal override void OnCommandListDragOver(CommandList cmdList, ref DragDropEffects effect)
        {
            // The base class decides first; this override can only narrow its result to None,
            // never widen it.
            base.OnCommandListDragOver(cmdList, ref effect);

            //
            //Early return if it has already been determined that the copied items are not OK to paste
            if (effect == DragDropEffects.None)
                return;

            //Drop of buttons is allowed but don't allow drop of other tree nodes
            Type thisType = this.GetType();
            // The drop is allowed only when this node type is registered for command list drops
            // and the list holds at least one macro; every other path falls through to None.
            foreach (DropPlayloadType dpt in CUITreeNode.mAllowedCommandListDropTypes)
            {
                if (dpt.NodeType == thisType && dpt.DropType != AllowedDropType.Stop)
                {
                    //Only corresponding items are ok for this drop...
                    foreach (CommandListEntry cle in cmdList)
                    {
                        // One macro is enough to keep the base effect; entries that are not macros
                        // are still filtered later in CommandListDrop.
                        if (cle.isMenuMacro)
                            return;
                    }
                    break;
                }
            }


            // Reached when this type is not registered, is registered as Stop, or the list holds
            // no macro.
            effect = DragDropEffects.None;
            return;
        }


        //
        // Summary:
        //     Ribbon fold panel constructor. This function is called to create new RibbonFoldPanel elements
        //     from RibbonFoldPanel MenuTagElement object.
        //
        // Parameters:
        //   rp:
        //     ribbon fold panel item
        //
        //   cuiFile:
        //     customization section
        public CUIRibbonFoldPanelNode(RibbonFoldPanel rp, CustomizationSection cuiFile)
            : base(cuiFile, rp, NodeTypes.RibbonFoldPanel, TreeNodeImageIndex.RibbonSubPanel, null /* we don't have SearchNodeHelperFunc defined for this node */, false)
        {
        }

        //
        // Summary:
        //     Holds the underlying RibbonFoldPanel node of the CUIRibbonFoldPanelNode tree node.
        //
        internal RibbonFoldPanel FoldPanel
        {
            get { return this.Tag as RibbonFoldPanel; }
        }


        //
        // Summary:
        //     Overriden. Called to initialize/populate child nodes of this node. PopulateChildNodes
        //     is generally called from PropertiesForm when the EditElementContents method is called
        //     to edit the node.
        //
        internal override void PopulateChildNodes()
        {
            // A fold panel with no item collection simply gets no child nodes.
            if (this.FoldPanel.Items == null)
                return;

            // go through all ribbon item, depending on type creates the new node, populates the child nodes
            foreach (RibbonItem ri in ((System.Collections.CollectionBase)this.FoldPanel.Items))
            {
                // Null items are skipped so that an item and its tree node stay in the same
                // relative order.
                if (ri == null)
                {
                    continue;
                }
                // Items whose type has no matching node yield null and are left out of the tree
                // while staying in the model.
                CUIRibbonContainerTreeNode itemNode = CUIRibbonItemNode.Create(this.CUIFile, ri);
                if (itemNode != null)
                {
                    // Children are populated before the node is attached, so the whole subtree is
                    // built in a single step.
                    itemNode.PopulateChildNodes();
                    Nodes.Add(itemNode);
                }
            }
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
            // Only ribbon container nodes carry an Item to clone; anything else is refused with
            // null.
            CUIRibbonContainerTreeNode sourceContainer = sourceNode as CUIRibbonContainerTreeNode;
            if (sourceContainer == null)
            {
                return null;
            }


            // create new item (clone), attach it to the root
            RibbonItem newItem = (RibbonItem)Activator.CreateInstance(sourceContainer.Item.GetType(), true);
            // The clone is parented to the menu group before CopyFrom so that the copy already
            // belongs to this file.
            newItem.Parent = this.CUIFile.MenuGroup;
            newItem.CopyFrom(sourceContainer.Item);


            // get existing ribbon item
            CUIRibbonItemNode refExistingItemNode = nodeOver as CUIRibbonItemNode;

            // insertion index
            int insertionItemIndex = -1;
            // Both indices stay -1 unless the drop lands on an item node that this panel holds; -1
            // makes the clone go to the end.
            int insertionNodeIndex = -1;
            if (refExistingItemNode != null && refExistingItemNode.Item != null)
            {
                insertionItemIndex = this.FoldPanel.Items.IndexOf(refExistingItemNode.Item);
                insertionNodeIndex = Nodes.IndexOf(nodeOver);
            }


            // This repeats the lookup just above with identical inputs, so it leaves both indices
            // unchanged.
            if (refExistingItemNode != null && refExistingItemNode.Item != null)
            {
                insertionItemIndex = this.FoldPanel.Items.IndexOf(refExistingItemNode.Item);
                insertionNodeIndex = Nodes.IndexOf(nodeOver);
            }


            //Add the child nodes to the fold panel. Ribbon's element
            //class will also take care of creating the element node.
            CUIRibbonContainerTreeNode elementNode = CUIRibbonItemNode.Create(this.CUIFile, newItem);


            // Fold panels show small buttons with text; reflection sets the style on any cloned
            // type that has a ButtonStyle property, and types without one are left as they are.
            PropertyInfo bs = newItem.GetType().GetProperty("ButtonStyle");
            if (bs != null)
            {
                bs.SetValue(newItem, RibbonButtonStyle.SmallWithText, null);
            }


            // The model list and the node list are changed in step at matching positions. Middle,
            // or an index that was not found, appends to the end.
            if (noMode == MultiSelectTreeview.NodeOverMode.Middle ||
                insertionItemIndex == -1 || insertionNodeIndex == -1)
            {
                this.FoldPanel.Items.Add(newItem);
                Nodes.Add(elementNode);
            }
            else if (noMode == MultiSelectTreeview.NodeOverMode.Top)
            {
                this.FoldPanel.Items.Insert(insertionItemIndex, newItem);
                Nodes.Insert(insertionNodeIndex, elementNode);
            }
            else
            {

                // A bottom drop goes after the target: over index 2 the clone lands at 3.
                this.FoldPanel.Items.Insert(insertionItemIndex + 1, newItem);
                Nodes.Insert(insertionNodeIndex + 1, elementNode);
            }


            // Marks the panel modified so that the clone is saved.
            this.FoldPanel.SetIsModified();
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
            // Command list drags are handled here without calling the base class, and this loop
            // leaves e.Effect unchanged.
            if (cmdList != null && cmdList.Count > 0)
            {
                foreach (CommandListEntry cle in cmdList)
                {
                    CommandListEntry entry = cle;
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

                    // A row panel node may be dropped only when this node sits directly under the
                    // panel source.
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
            // Toolbar controls and ribbon controls that a fold panel cannot hold are refused with
            // a dialog, and no node is created.
            if ((cle.IsRibbonControl && !IsValidRibbonControlType(cle.Uid)) || cle.IsToolbarControl)
            {
                Autodesk.Windows.TaskDialog dialog = Autodesk.Windows.TaskDialog.CreateFromFile(QuadatorTaskDialogs.Source(), "CUI.FoldPanelContents", null);
                dialog.Show();
                return null;
            }

            // Insertion is delegated to the row logic, which also handles a RibbonFoldPanel
            // parent; afterwards the new control is given the small-with-text style.
            TreeNode retVal = CUIRibbonRowNode.CommandListDrop(cui, ribbonElement, ribbonElementNode, cle, insertionNode, noMode, macroAction);
            if (retVal is CUIRibbonButtonNode)
            {
                CUIRibbonButtonNode ribbonButtonNode = retVal as CUIRibbonButtonNode;
                if (ribbonButtonNode.Button != null)
                    ribbonButtonNode.Button.ButtonStyle = RibbonButtonStyle.SmallWithText;
            }
            else if (retVal is CUIRibbonCommandButtonNode)
            {
                CUIRibbonCommandButtonNode ribbonCmdButtonNode = retVal as CUIRibbonCommandButtonNode;
                if (ribbonCmdButtonNode.Button != null)
                    ribbonCmdButtonNode.Button.ButtonStyle = RibbonButtonStyle.SmallWithText;
            }
            else if (retVal is CUIRibbonToggleButtonNode)
            {
                CUIRibbonToggleButtonNode toggleButtonNode = retVal as CUIRibbonToggleButtonNode;
                if (toggleButtonNode.Button != null)
                    toggleButtonNode.Button.ButtonStyle = RibbonButtonStyle.SmallWithText;
            }
            else if (retVal is CUIRibbonSplitButtonNode)
            {
                CUIRibbonSplitButtonNode SplitButtonNode = retVal as CUIRibbonSplitButtonNode;
                if (SplitButtonNode.SplitButton != null)
                    SplitButtonNode.SplitButton.ButtonStyle = RibbonButtonStyle.SmallWithText;
            }
            else if (retVal is CUIRibbonDataBoundDropDownNode)
            {
                CUIRibbonDataBoundDropDownNode DropDownNode = retVal as CUIRibbonDataBoundDropDownNode;
                if (DropDownNode.DataBoundDropDown != null)
                    DropDownNode.DataBoundDropDown.ButtonStyle = RibbonButtonStyle.SmallWithText;
            }

            // This is null when the row logic refused the entry.
            return retVal;
        }


        //
        // Summary:
        //     Called when drop occurs on the fold panel node in the customization tree.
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
            // A Middle drop inserts after the last child; Top and Bottom pass a null insertion
            // node and use the ends of the list.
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
            addMenuItemSeparator(cm);
            addEditMenuItem(cm, "CM_NewPanel", new System.EventHandler(this.cm_NewRibbonPanel_Click));
            addEditMenuItem(cm, "CM_NewFoldPanel", new System.EventHandler(this.cm_NewRibbonFoldPanel_Click));


            addMenuItemSeparator(cm);
            addEditMenuItem(cm, "CM_Convert2SubPanel", new System.EventHandler(this.cm_Convert2SubPanel_Click));
            // Rename is added with no handler and disabled.
            addMenuItem(cm, "CM_Rename", null, false);
            addMenuItem(cm, "CM_Delete", new System.EventHandler(this.cm_Remove_Click), this.IsEditEnable);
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
        //     Overriden. Called to delete underlying element.
        //
        // Returns:
        //     returns true if deletion succeeds or false otherwise.
        protected override bool OnDeleteElement()
        {
            // Only a fold panel whose parent is a row is removed from the model; true is returned
            // even when nothing is removed.
            CUIRibbonRowNode parentRow = this.Parent as CUIRibbonRowNode;
            if (parentRow != null && this.FoldPanel != null)
                parentRow.Row.Items.Remove(this.FoldPanel);
            return true;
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
        protected void cm_NewRibbonSubPanel_Click(object sender, EventArgs e)
        {
            // Needs a CUITreeNode parent, because the new fold panel is created by that parent.
            if (Parent == null || !(Parent is CUITreeNode))
                return;


            CUIRibbonFoldPanelNode node = (Parent as CUITreeNode).CreateNewRibbonFoldPanel();
            if (node != null)
            {
                node.EnsureVisible();
                // The new fold panel is given an initial row at once.
                CUIRibbonRowNode newRowNode = node.CreateNewRibbonRow();
                if (newRowNode != null)
                    newRowNode.EnsureVisible();
            }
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
        internal override TreeNodeCollection OnReorderingNodes(System.Collections.ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            // When a sibling fold panel is the target, the parent reorders instead, because the
            // nodes are siblings and not children.
            if (insertionNode.GetType() == this.GetType())
            {
                return parentHandleReordering(nodes, insertionNode, insertAfter);
            }
            // The model is reordered first, and the tree is then rebuilt from it so that both
            // agree.
            ReOrderingNodes(this.FoldPanel.Items, nodes, insertionNode, insertAfter);
            rePopulateChildNodes();
            this.FoldPanel.SetIsModified();
            return this.Nodes;
        }

        //
        // Summary:
        //     Called when convert fold panel->sub panel is clicked
        //
        // Parameters:
        //   sender:
        //     event sender
        //
        //   e:
        //     event args
        protected void cm_Convert2SubPanel_Click(object sender, EventArgs e)
        {
            // Conversion works only for a fold panel inside a row, because it replaces the panel
            // in that row at the same position.
            CUIRibbonRowNode parent = this.Parent as CUIRibbonRowNode;
            if (parent == null)
                return;

            CustomizationSection cSection = this.FoldPanel.CustomizationSection;

            RibbonRowPanel rPanel = new RibbonRowPanel(parent.Row);
            CUIRibbonRowPanelNode rPanelNode = new CUIRibbonRowPanelNode(rPanel, cSection);

            RibbonRow rRow = new RibbonRow(rPanel);
            CUIRibbonRowNode rRowNode = new CUIRibbonRowNode(rRow, cSection);

            // The new row panel holds a single row, and every item of the fold panel is moved into
            // that row in order.
            rPanel.Items.Add(rRow);
            rPanelNode.Nodes.Add(rRowNode);


            // Items are added to the new row without being removed from the fold panel, which is
            // itself taken out of the row below.
            foreach (RibbonItem i in this.FoldPanel.Items)
            {
                rRow.Items.Add(i);
                rRowNode.Nodes.Add(CUIRibbonItemNode.Create(cSection, i));
            }

            int indexIndex = -1;
            // When the fold panel is not in the model row, the method stops after the new objects
            // are built and the row is left unchanged.
            indexIndex = parent.Row.Items.IndexOf(this.FoldPanel);
            if (indexIndex == -1)
                return;

            // Removing and then inserting at the same index keeps the position: a panel at index 1
            // is replaced at index 1.
            parent.Row.Items.Remove(indexIndex);
            parent.Row.Items.Insert(indexIndex, rPanel);

            // The tree node is replaced at its own index, which can differ from the model index.
            indexIndex = parent.Nodes.IndexOf(this);
            if (indexIndex == -1)
                return;
            parent.Nodes.RemoveAt(indexIndex);
            parent.Nodes.Insert(indexIndex, rPanelNode);
            // The rebuild renumbers the sub-panel and fold panel labels of the parent row.
            parent.rePopulateChildNodes();

            rPanelNode.EnsureVisible();
        }
    }
}
