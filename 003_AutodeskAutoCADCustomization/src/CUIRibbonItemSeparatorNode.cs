/*
 * Makes a tree node for a ribbon separator, shown as "--", which lives inside a row, a split
 * button or a Quick Access toolbar. Deleting the node removes the separator model from whichever
 * of those three parents owns it. The node holds nothing itself: command-list drops on it are
 * handed to the row drop logic with the parent's item as the target. Every allowed drag payload is
 * accepted only as a sibling.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Represents a CUI Ribbon ItemSeparator node.
    /// </summary>
    internal class CUIRibbonItemSeparatorNode : CUIRibbonItemNode
    {
        #region Create CUIRibbonItemSeparatorNode
        public CUIRibbonItemSeparatorNode(RibbonSeparator rs, CustomizationSection cuiFile)
            : base(cuiFile, rs, NodeTypes.RibbonItemSeparator, TreeNodeImageIndex.Command, "--", false)
        {
            // The label is fixed to two dashes; there is no model name to display.
            Text = "--";
        }
        #endregion

        internal RibbonSeparator Separator
        {
            get { return this.Tag as RibbonSeparator; }
        }

        protected override void addContextMenuItems(ContextMenu cm)
        {
            addMenuItemSeparator(cm);

            // Rename gets no handler; only removal is wired up.
            addContextMenuRenameDelete(cm,
                null,
                new EventHandler(cm_Remove_Click),
                false);

            addContextMenuDuplicateCopyPaste(cm);
        }

        protected override void cm_Remove_Click(object sender, EventArgs e)
        {
            // Removes all selected nodes, not just this one, passing false for both flags, whereas
            // the panel and split-button nodes pass true first.
            MSTreeView.RemoveSelectedNodes(false, false);
        }

        protected override bool OnDeleteElement()
        {
            // The parent's type decides which collection owns the separator, checked in the order
            // row, split button, QAT toolbar. With any other parent, or a null model on either
            // side, nothing is removed, but true is still returned.
            if (Parent is CUIRibbonRowNode)
            {
                CUIRibbonRowNode panel = Parent as CUIRibbonRowNode;
                if (panel.Row != null && Separator != null)
                {
                    panel.Row.Items.Remove(Separator);
                }
            }
            else if (Parent is CUIRibbonSplitButtonNode)
            {
                CUIRibbonSplitButtonNode splitButton = Parent as CUIRibbonSplitButtonNode;
                if (splitButton.SplitButton != null && Separator != null)
                {
                    splitButton.SplitButton.Items.Remove(Separator);
                }
            }
            else if (Parent is CUIQATToolbarNode)
            {
                CUIQATToolbarNode toolbar = Parent as CUIQATToolbarNode;
                if (toolbar.QATToolbar != null && toolbar.QATToolbar.RibbonItems != null && Separator != null)
                {
                    toolbar.QATToolbar.RibbonItems.Remove(Separator);
                }
            }
            return true;
        }

        #region CommandList Drop and supported drop payload types

        internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
        {
            // Entries that are neither macros nor ribbon controls are refused with null.
            if (cle.isMenuMacro == false && cle.IsRibbonControl == false)
                return null;
            // The drop is treated as a drop into the parent. The parent's tag is the target
            // container and the parent node receives the new item, with this separator as the
            // insertion point.
            return CUIRibbonRowNode.CommandListDrop(mCUIFile, Parent.Tag as RibbonItem, Parent, cle, insertionNode, noMode, macroAction);
        }

        /// <summary>
        /// Every listed type is Sibling, so dropped items land next to the separator, never inside
        /// it.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
            {
                 new DropPlayloadType (typeof(CUIRibbonCommandButtonNode), AllowedDropType.Sibling),
                 new DropPlayloadType (typeof(CUIRibbonItemSeparatorNode), AllowedDropType.Sibling),
                 new DropPlayloadType (typeof(CUIRibbonControlNode), AllowedDropType.Sibling),
                 new DropPlayloadType (typeof(CUIRibbonSplitButtonNode), AllowedDropType.Sibling),
                 new DropPlayloadType (typeof(CUIRibbonButtonNode), AllowedDropType.Sibling),
                 new DropPlayloadType (typeof(CUIRibbonRowPanelNode), AllowedDropType.Sibling),
                 new DropPlayloadType (typeof(CUIRibbonToggleButtonNode), AllowedDropType.Sibling),
                 new DropPlayloadType (typeof(CUIRibbonDataBoundDropDownNode), AllowedDropType.Sibling)

            };
        #endregion
    }
}
