using System;
using System.Collections;
using System.Collections.Specialized;
using System.Data;
using System.Windows.Forms;

using MyAutoCAD;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Tree node for the double click action collection of one CUI file; each child is a
    /// CUIDoubleClickActionNode whose position matches the action's index in the collection.
    /// </summary>
    class CUIDoubleClickActionsNode : CUIContainerTreeNode
    {
        public CUIDoubleClickActionsNode(DoubleClickCollection doubleclickActions, CustomizationSection cuiFile)
            : base(cuiFile, doubleclickActions, NodeTypes.DoubleClickActions, TreeNodeImageIndex.DoubleClickActions, "TV_DoubleClickActions", true)
        {
            // Children are built on demand, so a fresh node only carries a placeholder until it
            // leaves lazy load mode.
            mLazyLoad = true;
        }

        public DoubleClickCollection DoubleClickActions => Tag as DoubleClickCollection;

        /// <summary>
        /// Both whole actions and single command nodes may be dropped here; each lands as a child
        /// of this node.
        /// </summary>
        static public DropPlayloadType[] AllowedDragDropPayLoadTypes =
        {
         new DropPlayloadType(typeof(CUIDoubleClickActionNode), AllowedDropType.Child),
         new DropPlayloadType(typeof(CUIDoubleClickCmdNode), AllowedDropType.Child),
        };

        internal override void PopulateChildNodes()
        {
            if (mLazyLoad)
            {
                // While lazy, only the placeholder is created; the real children appear after
                // exitLazyLoadMode.
                createLazyNode();
                return;
            }

            DoubleClickCollection collection = Tag as DoubleClickCollection;
            if (collection != null)
            {
                foreach (DoubleClickAction dca in collection)
                {
                    CUIDoubleClickActionNode dcaNode = new CUIDoubleClickActionNode(dca, mCUIFile);
                    Nodes.Add(dcaNode);

                    // Each action node adds its own command child, so the subtree is complete once
                    // this loop ends.
                    dcaNode.PopulateChildNodes();
                }
            }
            // Icons are refreshed after all children exist, because RefreshChildNodeIcons does
            // nothing unless the child count equals the collection count.
            RefreshChildNodeIcons(CUIFile.MenuGroup);
        }

        
        internal override void OnCommandListDragOver(CommandList cmdList, ref DragDropEffects effect)
        {
            // A double click action holds one command, so a drag carrying more than one command is
            // refused.
            if (cmdList != null && cmdList.Count > 1) // command list shouldn't have more than 1 item at this point in the code by Treeview represents all of the commands being copied
            {
                effect = DragDropEffects.None;
                return;
            }
            base.OnCommandListDragOver(cmdList, ref effect);
        }


        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, 
                                             MultiSelectTreeview.NodeOverMode noMode,
                                             ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            CUIDoubleClickActionNode dcaSourceNode = sourceNode as CUIDoubleClickActionNode;
            CUIDoubleClickCmdNode dccSourceNode = sourceNode as CUIDoubleClickCmdNode;

            if (dcaSourceNode != null)
            {
                // The dropped copy goes next to the action or command it is over; a command
                // over-node is passed as the insertion point too, and any other target gives null.
                object insertionPoint = 
                    (nodeOver is CUIDoubleClickActionNode || 
                     nodeOver is CUIDoubleClickCmdNode) 
                    ? getInsertionNodeTag(nodeOver, noMode != MultiSelectTreeview.NodeOverMode.Top) 
                    : null;

                // The copy is made in this file's menu group, even when the source node comes from
                // another file.
                return mCUIFile.MenuGroup.DoubleClickActions.Clone(dcaSourceNode.Tag as DoubleClickAction, insertionPoint as DoubleClickAction);
            }

            if (dccSourceNode != null)
            {
                if (nodeOver is CUIDoubleClickActionNode)
                {
                    // command macro dropped onto DoubleClickActionNode -- if the DoubleClickAction doesn't have a DoubleClickCmd
                    // then add it
                    CUIDoubleClickActionNode dcaOver = nodeOver as CUIDoubleClickActionNode;
                    if (dcaOver != null)
                    {
                        // Any command the action already has is replaced by the dropped one.
                        dcaOver.DoubleClickAction.DoubleClickCmd = new DoubleClickCmd(dcaOver.DoubleClickAction, dccSourceNode.Tag);
                        if (!dcaOver.IsExpanded)
                        {
                            // Expanding shows the new command child at once.
                            dcaOver.Expand();
                        }
                    }                        
                }
                else if (nodeOver is CUIDoubleClickCmdNode)
                {
                    // command macro dropped onto DoubleClickCmdNode -- replace the DoubleClickCmd of its DoubleClickAction
                    CUIDoubleClickCmdNode dccOver = nodeOver as CUIDoubleClickCmdNode;
                    if (dccOver != null)
                    {
                        // A command node's parent is its action, and that action receives the
                        // replacement command.
                        CUIDoubleClickActionNode dcaOver = dccOver.Parent as CUIDoubleClickActionNode;
                        if (dcaOver != null)
                        {
                            DoubleClickAction dca = dcaOver.DoubleClickAction;
                            if (dca != null)
                            {
                                dca.DoubleClickCmd = new DoubleClickCmd(dcaOver.DoubleClickAction, dccSourceNode.Tag);
                                if (!dcaOver.IsExpanded)
                                {
                                    dcaOver.Expand();
                                }
                            }
                        }
                    }                  
                }
                else
                {
                    // Command macro dropped on DoubleClickActions node -- create new DoubleClickAction node
                    DoubleClickAction dca = new DoubleClickAction(mCUIFile.MenuGroup);
                    // The new action gets the dropped command before its node is built, so
                    // PopulateChildNodes below adds the command child.
                    dca.DoubleClickCmd = new DoubleClickCmd(dca, dccSourceNode.Tag);
                    CUIDoubleClickActionNode dcaNode = new CUIDoubleClickActionNode(dca, mCUIFile);
                    dcaNode.PopulateChildNodes();
                    dcaNode.Expand();

                    // The node is returned and not added here; the caller places it in the tree.
                    return dcaNode;
                }                
            }

            return null;
        }


        internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode, 
                                                     MultiSelectTreeview.NodeOverMode noMode, 
                                                     MacroCloneAction macroAction)
        {
            // Both the Control and the Group source give null, so no command list drop is ever
            // handled on this node.
            if (cle.Source == CommandList.kControl)
            {
                // Command Lists requested from the Control side of things are handled in the command macro nodes -- so we ignore the percolating control here
                // If the command list is requested from the Group side of things then we allow it to be handled at the group level besause CommandList nodes
                // in the CommandListTab are wrapped with the Group node.   We wouldn't want to drop the commandlist on a double click action
                return null;
            }

            // a Group CommandList is synonomous with the DoubleClickAction itself -- it is rejected
            return null;
        }

        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            DoubleClickCollection doubleClickActions = Tag as DoubleClickCollection;

            // The collection is reordered along with the nodes so that index i keeps matching
            // child i.
            TreeNodeCollection tnc = reOrderingNodes(doubleClickActions, nodes, insertionNode, insertAfter);
            // After a reorder, which duplicate an action's position marks as overridden can
            // change, so the icons are worked out again.
            RefreshChildNodeIcons(CUIFile.MenuGroup);
            return tnc;
        }


        protected override void addContextMenuItems(ContextMenu cm)
        {
            addEditMenuItem(cm, "CM_DoubleClickAction", new EventHandler(cm_NewDoubleClickAction_Click));
            addContextMenuDuplicateCopyPaste(cm);
        }

        private void cm_NewDoubleClickAction_Click(object sender, EventArgs e)
        {
            CUIDoubleClickActionNode node = createNewDoubleClickAction();

            node.EnsureVisible();
            startLabelEdit(node);
        }

        private CUIDoubleClickActionNode createNewDoubleClickAction()
        {
            CUITreeNode node = GetDoubleClickActionsNode();

            // Leaving lazy mode first builds the existing children, so the new node goes after the
            // real last child and not after a placeholder.
            node.exitLazyLoadMode();
            CustomizationSection cui = CUIFile;
            MenuGroup group = cui.MenuGroup;
            DoubleClickAction dca = new DoubleClickAction(cui.MenuGroup);

            CUIDoubleClickActionNode newNode = new CUIDoubleClickActionNode(dca, cui);

            TreeNodeCollection tnc = node.Nodes;
            int count = tnc.Count;
            // The new action is appended: it goes after the last child, or alone when the list is
            // empty.
            insertAfterNode(tnc, newNode, count == 0 ? null : tnc[count - 1]);

            return newNode;
        }

        
        /// <summary>
        /// Handler for a changed DXF name; the changed action's own menu group is passed on so
        /// duplicates are checked again.
        /// </summary>
        static internal void OnDxfNameChange(object sender, DoubleClickDxfNameChangedEventArgs eventArgs)
        {
            // Double click node is null when MenuGroup is read from enterprise CUI and there are partial CUIs
            // Ignore the event.
            if (sender == null)
                return;

            // The node is looked up by its localized label, so only a node with that exact text is
            // refreshed.
            CUIDoubleClickActionsNode node = MainForm.mainTab.TreeViewControl.TreeView.FindTreeNode(LocalResources.GetString("TV_DoubleClickActions")) as CUIDoubleClickActionsNode;
            if (node != null)
            {
                node.RefreshChildNodeIcons(eventArgs.DoubleClickActionChanged.Parent);
            }
        }

        // Marks the double click actions whose DXF name is defined again by a double click action
        // of another CUI file that takes precedence
        internal void RefreshChildNodeIcons(MenuGroup menuGroup)
        {         
            // Nodes are matched to actions by index, so nothing is done when the collection and
            // child counts differ.
            if (menuGroup == null) return;

            DoubleClickCollection dca = menuGroup.DoubleClickActions;
             if (dca == null || dca.Count == 0) return;

            // Must have same number of children, no need to continue if not the same number
            if (dca.Count != Nodes.Count) return;

            StringCollection usedDxfNames = new StringCollection();
            DoubleClickActionList dcaList = new DoubleClickActionList(); // All DCA's from all CUI file types
            // The combined list keeps load order: enterprise, its partials, main, then main
            // partials, or only one side in transfer mode.
            PopulateDoubleClickActionList(menuGroup, dcaList);
            int numCUIElements = dcaList.Count;

            string dxfName = null;
            int idx = 0;
            DoubleClickAction CUIElement = null;
            bool DCBeingDefined = false;
            bool DCBeingIgnored = false;
            // Loop through display list entries
            foreach (DoubleClickAction node in dca)
            {
                if (node == null) continue;
                dxfName = node.DxfName;
                // Each DXF name is handled once; actions with a null name are skipped and keep
                // their current icon.
                if (dxfName == null || usedDxfNames.Contains(dxfName)) continue;
                DCBeingDefined = false;
                DCBeingIgnored = false;
                // Search all CUI elements backwards. Allows the lowest CUI menu double click
                // entry to stop at the first item and allows others to be checked for ignore
                for (int i = numCUIElements - 1; i >= 0; --i)
                {
                    CUIElement = dcaList[i];
                    if (CUIElement == null || CUIElement.DxfName == null ||
                        CUIElement.DxfName.CompareTo(dxfName) != 0) continue;
                    DCBeingIgnored = false;
                    if (DCBeingDefined) DCBeingIgnored = true;
                    else if (CUIElement.DxfName.CompareTo(dxfName) == 0) DCBeingDefined = true;
                    // If the specified cui element name is in the double click action collection
                    if (DoubleClickActions.Contains(CUIElement))
                    {
                        idx = DoubleClickActions.IndexOf(CUIElement);
                        // This cast relies on the child order equalling the collection order,
                        // which is checked above through the counts.
                        CUIDoubleClickActionNode actionNode = (CUIDoubleClickActionNode)Nodes[idx];
                        if (actionNode != null) actionNode.UpdateNodeIcon(DCBeingIgnored);
                    }
                }
                usedDxfNames.Add(dxfName);
            }
        }

        // Gets all double click actions/objects form all of the different CUI files
        // we have to check all of the CUI file types because they may be duplicate double click actions
        private void PopulateDoubleClickActionList(MenuGroup menuGroup, DoubleClickActionList dcaList)
        {
            // In the transfer tab only the matching side's file is collected, with no partials, so
            // no duplicates from other files are marked there.
            MainForm mainTab = MainForm.mainTab;
            // Transfer mode
            if (mainTab != null && mainTab.SelectedTab == MainForm.TabPageIndex.TransferTab)
            {
                bool leftSide = false;
                // The side is found by comparing collection references, so a group whose
                // collection is on neither side yields an empty list.
                if (mainTab.TransferLeftMainCUIFile.MenuGroup.DoubleClickActions ==
                    menuGroup.DoubleClickActions) leftSide = true;
                if (leftSide) PopulateDoubleClickActionList(dcaList, mainTab.TransferLeftMainCUIFile);
                else if (mainTab.TransferRightMainCUIFile.MenuGroup.DoubleClickActions ==
                    menuGroup.DoubleClickActions) PopulateDoubleClickActionList(dcaList, mainTab.TransferRightMainCUIFile);
                
                return;
            }

            // Normal mode
            // Enterprise CUI
            if (Document.EnterpriseCUIFile != null)
            {
                PopulateDoubleClickActionList(dcaList, Document.EnterpriseCUIFile);

                // Partials come in the order getOrderedPartialCUIs returns, and that order decides
                // which duplicate wins.
                ArrayList partialCUIsEnt = Document.getOrderedPartialCUIs(Document.EnterpriseCUIDoc);
                foreach (CustomizationSection part in partialCUIsEnt)
                {
                    PopulateDoubleClickActionList(dcaList, part);
                }
            }

            // Main CUI
            PopulateDoubleClickActionList(dcaList, Document.MainCuiFile);

            // Partials
            foreach (CustomizationSection part in Document.getOrderedPartialCUIs(Document.MainCuiDoc))
            {
                PopulateDoubleClickActionList(dcaList, part);
            }
        }

        private void PopulateDoubleClickActionList(DoubleClickActionList dcaList, CustomizationSection cui)
        {
            // A file without double click actions adds nothing.
            if (cui.MenuGroup.DoubleClickActions != null)
            {
                foreach (DoubleClickAction CUIElement in cui.MenuGroup.DoubleClickActions)
                {
                    dcaList.Add(CUIElement);
                }
            }
        }
    }
}
