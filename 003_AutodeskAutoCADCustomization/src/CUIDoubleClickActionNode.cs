/*
 * Shows one double-click action as a tree node labeled with the action's name, with at most one
 * child node for its command. When a command list entry that does not come from the Control side
 * is dropped, its macro is cloned into this section and replaces the action's command and child
 * node. Lists with more than one entry are refused during drag-over. Cloning and reordering go to
 * the parent's handlers, and deleting removes the action from the parent's collection and then
 * refreshes the parent's duplicate-DXF icons.
 */
using System;
using System.Windows.Forms;
using System.Collections;
using Autodesk.AutoCAD.Customization;

using MyAutoCAD;
using Document = MyAutoCAD.Document;

namespace Autodesk.AutoCAD.Customization
{
    class CUIDoubleClickActionNode : CUIContainerTreeNode
    {
        /// <summary>
        /// The label is set during construction, so the node shows the action's name as soon as it
        /// exists.
        /// </summary>
        public CUIDoubleClickActionNode(DoubleClickAction doubleclickAction, CustomizationSection cuiFile)
            : base(cuiFile, doubleclickAction, NodeTypes.DoubleClickAction, TreeNodeImageIndex.DoubleClickAction, "TV_DoubleClickAction", true)
        {
            UpdateLabel();
        }

        /// <summary>
        /// This is null whenever Tag holds something other than a DoubleClickAction, which is why
        /// the members below check it before use.
        /// </summary>
        internal DoubleClickAction DoubleClickAction => Tag as DoubleClickAction;

        /// <summary>
        /// Another action node may be dropped beside this node, while a command node may only be
        /// dropped inside it.
        /// </summary>
        static public DropPlayloadType[] AllowedDragDropPayLoadTypes =
        {
         new DropPlayloadType(typeof(CUIDoubleClickActionNode), AllowedDropType.Sibling),
         new DropPlayloadType(typeof(CUIDoubleClickCmdNode), AllowedDropType.Child),
        };


        internal override void UpdateLabel()
        {
            DoubleClickAction dca = DoubleClickAction;

            if (dca != null)
            {
                // Line breaks in the name become spaces so the label stays on one tree line.
                Text = Util.ReplaceNewLineWithSpace(dca.Name);
            }
        }

        protected override void setNewName(string name)
        {
            DoubleClickAction dca = DoubleClickAction;

            if (dca != null)
            {
                // Only the model's name changes here; the node text is not refreshed in this
                // method.
                dca.Name = name;
            }
        }

        internal override void PopulateChildNodes()
        {
            // At most one child is added because an action holds a single command; an action
            // without a command gets no children.
            if (DoubleClickAction != null && DoubleClickAction.DoubleClickCmd != null)
            {
                CUIDoubleClickCmdNode child = new CUIDoubleClickCmdNode(DoubleClickAction.DoubleClickCmd, mCUIFile);
                Nodes.Add(child);
            }
        }

        
        internal override void OnCommandListDragOver(CommandList cmdList, ref DragDropEffects effect)
        {
            // An action can hold only one command, so a list of two or more entries is refused
            // while dragging, before any drop happens.
            if (cmdList != null && cmdList.Count > 1) // command list shouldn't have more than 1 item at this point in the code by Treeview represents all of the commands being copied
            {
                effect = DragDropEffects.None;
                return;
            }
            base.OnCommandListDragOver (cmdList, ref effect);
        }


        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, 
                                             MultiSelectTreeview.NodeOverMode noMode, 
                                             ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            return parentHandleCloning(sourceNode, nodeOver, noMode, ref mAction, ref cAction);
        }


        internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode,
                                                     MultiSelectTreeview.NodeOverMode noMode,
                                                     MacroCloneAction macroAction)
        {
            if (cle.Source == CommandList.kControl)
            {
                // Command Lists requested from the Control side of things are handled in the command macro nodes -- so we ignore the percolating control here
                return null;
            }

            // The dropped macro is cloned into this node's customization section; if cloning
            // returns null, the drop is abandoned.
            MenuMacro menuMacro = cloneMenuMacro(mCUIFile, cle.MenuMacro);

            if (menuMacro == null) { return null; }


            if (DoubleClickAction == null) return null;

            DoubleClickCmd dcc = DoubleClickAction.DoubleClickCmd;
            // Dropping the macro the action already references changes nothing: when the element
            // IDs match, null is returned and the child node is left as it was.
            if (dcc != null && dcc.MenuMacroReference.ElementID.Equals(menuMacro.ElementID))
            {
                return null;
            }

            // The new command replaces any earlier one on the action.
            DoubleClickCmd newObj = new DoubleClickCmd(DoubleClickAction, menuMacro);
            DoubleClickAction.DoubleClickCmd = newObj;

            // The old child node no longer matches the model, so the child list is cleared and
            // holds only the new command node, which is returned to the caller.
            Nodes.Clear();
            TreeNode child = new CUIDoubleClickCmdNode(newObj, mCUIFile);
            Nodes.Insert(0, child);

            return child;
        }

        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, 
                                                               TreeNode insertionNode, 
                                                               bool insertAfter)
        {
            return parentHandleReordering(nodes, insertionNode, insertAfter);
        }


        protected override bool OnDeleteElement()
        {
            // The parent's Tag must be the collection that contains this action; otherwise nothing
            // is removed and false is returned.
            DoubleClickCollection doubleClickActions = this.Parent.Tag as DoubleClickCollection;


            if (doubleClickActions != null && doubleClickActions.Contains(this.Tag as DoubleClickAction))
            {
                doubleClickActions.Remove(this.Tag as DoubleClickAction);

                CUIDoubleClickActionsNode node = this.Parent as CUIDoubleClickActionsNode;
                if (node != null)
                {
                    // Removing an action can end a DXF-name conflict among the remaining actions,
                    // so their icons are recomputed against this file's menu group.
                    node.RefreshChildNodeIcons(CUIFile.MenuGroup);
                }

                return true;
            }

            return false;
        }

        protected override void addContextMenuItems(ContextMenu cm)
        {
            addEditMenuItem(cm, "CM_DoubleClickAction", new EventHandler(cm_NewDoubleClickAction_Click));
            addContextMenuRenameDelete(cm, new EventHandler(cm_Rename_Click), new EventHandler(cm_Remove_Click), false);
            addContextMenuDuplicateCopyPaste(cm);
        }

        internal override void cm_Paste_Click(object sender, EventArgs e)
        {
            DoPaste(sender, e, true);
        }

        private void cm_NewDoubleClickAction_Click(object sender, EventArgs e)
        {
            CUIDoubleClickActionNode node = createNewDoubleClickAction();

            node.EnsureVisible();
            // The new node is scrolled into view and opened for label editing straight away.
            startLabelEdit(node);
        }

        private CUIDoubleClickActionNode createNewDoubleClickAction()
        {
            // The new action is added under the double-click actions node, not under this node.
            CUITreeNode node = GetDoubleClickActionsNode();

            // Lazy-load mode is left first, so the child list read below holds the real action
            // nodes.
            node.exitLazyLoadMode();
            CustomizationSection cui = CUIFile;
            MenuGroup group = cui.MenuGroup;
            DoubleClickAction dca = new DoubleClickAction(cui.MenuGroup);

            CUIDoubleClickActionNode newNode = new CUIDoubleClickActionNode(dca, cui);

            TreeNodeCollection tnc = node.Nodes;
            int count = tnc.Count;
            // The node is appended after the last child, or inserted with a null anchor when there
            // are no children; for example, with 3 children it goes after tnc[2].
            insertAfterNode(tnc, newNode, count == 0 ? null : tnc[count - 1]);

            return newNode;
        }

        // Updates the node image based on if it conflicts with a
        // double click action of the same DXF name from a different cui file
        internal void UpdateNodeIcon(bool bIsDuplicate)
        {
            int icon = (int)TreeNodeImageIndex.DoubleClickAction;
            if (bIsDuplicate) icon = (int)TreeNodeImageIndex.DoubleClickActionMixed;
            // Both image indexes are set together so the node shows the same image whether or not
            // it is selected, and they are only reassigned when either one differs.
            if (ImageIndex != icon || SelectedImageIndex != icon)  ImageIndex = SelectedImageIndex = icon;
        }
    }
}
