/*
 * Shows a double-click action's single command as a leaf node labeled with the name of the
 * referenced macro. Cloning, command-list drops and reordering are passed to the parent's
 * handlers, and only another command node may be dropped beside it. Deleting clears the command on
 * the parent action rather than removing a collection entry. The context menu offers delete
 * without rename, and a command that appends a new action under the double-click actions node and
 * opens it for naming.
 */
using System;
using System.Data;
using System.Windows.Forms;
using System.Collections;
using Autodesk.AutoCAD.Customization;
using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Interop.Common;
using MyAutoCAD;


namespace Autodesk.AutoCAD.Customization
{
    class CUIDoubleClickCmdNode : CUIItemTreeNode
    {
        /// <summary>
        /// This hides the base Tag with a typed view; reading it gives null when the stored object
        /// is not a DoubleClickCmd.
        /// </summary>
        public new DoubleClickCmd Tag
        { 
            get
            {
                return base.Tag as DoubleClickCmd;
            }
            set
            {
                base.Tag = value;
            }
        }


        /// <summary>
        /// No resource ID is passed, so the label comes entirely from UpdateLabel.
        /// </summary>
        public CUIDoubleClickCmdNode(DoubleClickCmd doubleclickCmd, CustomizationSection cuiFile)
            : base(cuiFile, doubleclickCmd, NodeTypes.DoubleClickCmd, TreeNodeImageIndex.Command, null, false)
        {
            UpdateLabel();
        }

        internal override void UpdateLabel()
        {
            DoubleClickCmd cmd = Tag;

            // When there is no command or no macro ID, the existing label is left unchanged.
            if (cmd != null && cmd.MacroID != null)
            {
                // The macro is looked up by ID in this node's customization section; if it is not
                // found or has no macro object, the localized TV_None text is shown instead.
                MenuMacro menuMacro = mCUIFile.getMenuMacro(cmd.MacroID);
                if (menuMacro != null && menuMacro.macro != null)
                {
                    Text = Util.ReplaceNewLineWithSpace(menuMacro.macro.Name);
                }
                else
                {
                    Text = LocalResources.GetString("TV_None");
                }
            }
        }


        public static DropPlayloadType[] AllowedDragDropPayLoadTypes =
        {
         new DropPlayloadType(typeof(CUIDoubleClickCmdNode), AllowedDropType.Sibling)
        };


        internal override void OnCommandListDragOver(CommandList cmdList, ref DragDropEffects effect)
        {
            // Each action holds a single command, so dragging a multi-entry list over this node is
            // refused in the same way as over its parent.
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
            return parentHandleCloning(sourceNode, nodeOver, noMode, ref mAction, ref cAction);
        }


        internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, 
                                                     MacroCloneAction macroAction)
        {
            // Drops are resolved by the parent action node, which owns the command and replaces
            // this node.
            return parentHandleCommandListDrop(cle, insertionNode, noMode, macroAction);
        }

        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, 
                                                               TreeNode insertionNode, 
                                                               bool insertAfter)
        {
            return parentHandleReordering(nodes, insertionNode, insertAfter);
        }


        protected override bool OnDeleteElement()
        {
            // Deletion sets the parent action's command to null; it returns false when the parent
            // is not an action or already has no command.
            DoubleClickAction dca = this.Parent.Tag as DoubleClickAction;
            if (dca != null && dca.DoubleClickCmd != null)
            {
                dca.DoubleClickCmd = null;
                return true;
            }

            return false;
        }


        protected override void addContextMenuItems(ContextMenu cm)
        {
            addEditMenuItem(cm, "CM_DoubleClickAction", new EventHandler(cm_NewDoubleClickAction_Click));
            // No rename handler is passed, because the label is derived from the macro's name in
            // UpdateLabel.
            addContextMenuRenameDelete(cm, null, new EventHandler(cm_Remove_Click), false);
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
            startLabelEdit(node);
        }

        private CUIDoubleClickActionNode createNewDoubleClickAction()
        {
            // The new action is added under the double-click actions node, not beside this
            // command.
            CUITreeNode node = GetDoubleClickActionsNode();

            node.exitLazyLoadMode();
            CustomizationSection cui = CUIFile;
            MenuGroup group = cui.MenuGroup;
            DoubleClickAction dca = new DoubleClickAction(cui.MenuGroup);

            CUIDoubleClickActionNode newNode = new CUIDoubleClickActionNode(dca, cui);

            TreeNodeCollection tnc = node.Nodes;
            int count = tnc.Count;
            // The node is appended after the last action, or inserted with a null anchor when the
            // list is empty.
            insertAfterNode(tnc, newNode, count == 0 ? null : tnc[count - 1]);

            return newNode;
        }

    }
}
