/*
 * Makes a ribbon tree node whose model holds a single command, so the node takes a command's
 * content rather than child items. Dropping a menu macro onto the middle of the node, or cloning a
 * compatible button node onto it, copies that command into the holder. A command-list drop near
 * the bottom, when the parent is a split button, is passed to the split button so the item is
 * inserted there. Drags over the top third of the node are refused, and the context menu offers
 * rename, removing the command, and copy/paste.
 */
using System;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Represents a CUI Ribbon CommandHolder node.
    /// </summary>
    internal abstract class CUIRibbonCommandHolderNode : CUIRibbonItemNode
    {
        #region Create CUIRibbonCommandHolderNode
        public CUIRibbonCommandHolderNode(RibbonCommandHolder item, CustomizationSection cuiFile)
            : base(cuiFile, item, NodeTypes.RibbonItem, TreeNodeImageIndex.RibbonDialogBoxLauncher, null, false)
        {
        }
        #endregion

        /// <summary>
        /// Typed view of the node's Tag; it is null when the tag is not a RibbonCommandHolder.
        /// </summary>
        internal RibbonCommandHolder Launcher
        {
            get { return this.Tag as RibbonCommandHolder; }
        }

        /// <summary>
        /// Deleting the node clears the command reference and leaves the holder in its parent. It
        /// returns false, unlike the separator and split button nodes, which return true.
        /// </summary>
        protected override bool OnDeleteElement()
        {
            if (Launcher != null)
            {
                Launcher.CommandID = null;
            }
            return false;
        }

        #region CommandList Drop and supported drop payload types

        internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
        {
			// Only menu-macro entries can fill a holder; ribbon controls and other entries get
			// null.
			if (cle.isMenuMacro == false)
				return null;

            MenuMacro item = cle.MenuMacro;

            if (item == null)
                return null;

            // Middle copies the macro into this holder and returns this node. Bottom under a
            // split-button parent is re-dispatched to that parent with this node as the insertion
            // point. Top, and Bottom under any other parent, return null.
            if (noMode == MultiSelectTreeview.NodeOverMode.Middle)
            {
                Launcher.CopyFrom(item);
                return this;
            }
            else if (noMode == MultiSelectTreeview.NodeOverMode.Bottom &&
                Parent is CUIRibbonSplitButtonNode)
            {
                return (Parent as CUIRibbonSplitButtonNode).OnCommandListDrop(cle, this, noMode, macroAction);
            }
            return null;
        }

        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            // Only the three button-like node kinds are accepted. Their model item overwrites this
            // holder's command instead of adding a new element.
            if (!(sourceNode is CUIRibbonCommandHolderNode) && !(sourceNode is CUIRibbonCommandButtonNode) && !(sourceNode is CUIRibbonButtonNode))
            {
                return null;
            }

            Launcher.CopyFrom(sourceNode.Tag as RibbonItem);
            return this;
        }

        internal override void OnDragOver(DragEventArgs e)
        {
            MultiSelectTreeview mstv = MSTreeView;
            // The cursor's height is measured from the node's top edge. For a node 18 pixels tall,
            // Height / 3 is 6: y from 0 to 5 refuses the drag, and y of 6 or more goes to the base
            // check.
            int y = mstv.PointToClient(Cursor.Position).Y - Bounds.Top;
            if (y < Bounds.Height / 3)
            {
                e.Effect = DragDropEffects.None;
                return;
            }
            base.OnDragOver(e);
        }
        #endregion

        protected override void addContextMenuItems(ContextMenu cm)
        {
            addMenuItemSeparator(cm);

            addMenuItem(cm, "CM_Rename", null, false);
            
            // Remove is enabled only when editing is allowed, the holder exists and it has a
            // non-empty CommandID. The && chain keeps CommandID from being read when Launcher is
            // null.
            bool enableRemoveCommand = IsEditEnable;
            enableRemoveCommand = enableRemoveCommand && Launcher != null;
            enableRemoveCommand = enableRemoveCommand && !String.IsNullOrEmpty(Launcher.CommandID);
            addMenuItem(cm, "CM_Remove_PRIMARY_Command", new EventHandler(cm_Remove_Click), enableRemoveCommand);
            
            addMenuItemSeparator(cm);

            // Copy is listed only when the node may be dragged. Paste is always listed, but it is
            // enabled only if pasting is allowed and editing is on.
            if (IsStartDragAllowed())
            {
                addMenuItem(cm, "CM_Copy", new EventHandler(cm_Copy_Click), true);
            }           
            addMenuItem(cm, "CM_Paste", new EventHandler(cm_Paste_Click), IsPasteAllowed() && IsEditEnable);
        }
    }
}
