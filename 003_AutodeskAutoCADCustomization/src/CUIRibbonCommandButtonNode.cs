/*
 * Ties a RibbonCommandButton to a tree node. The label prefers the button's display name and falls
 * back to the name of the macro it references. Deleting the node removes the button from the row,
 * fold panel, split button or quick-access toolbar its parent wraps; the two toolbar cases also
 * mark the toolbar modified and raise its modified event. The context menu gains QAT-only entries
 * when the button sits on a QAT toolbar, either directly or inside a split button. A static table
 * lists which node types may be dropped next to it.
 */
using System;
using System.Collections.Generic;

using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Interop.Common;
using System.Windows.Forms;

using Autodesk.AutoCAD.Customization;
using Autodesk.Windows;

namespace Autodesk.AutoCAD.Customization
{
    //
    // RibbonCommandButton
    //
    internal class CUIRibbonCommandButtonNode : CUIRibbonItemNode
    {
        #region Properties and Methods
        public CUIRibbonCommandButtonNode(RibbonCommandButton ribbonButton, CustomizationSection cuiFile)
            : base(cuiFile, ribbonButton, NodeTypes.RibbonItem, TreeNodeImageIndex.Command, null, false)
        {
            UpdateLabel();
        }

        /// <summary>
        /// Null when Tag is not a RibbonCommandButton.
        /// </summary>
        internal RibbonCommandButton Button { get { return Tag as RibbonCommandButton; } }

        internal override void UpdateLabel()
        {
            if (Button != null)
            {
                // Example: an empty DisplayName and a referenced macro named M give the label M.
                // With no display name and no macro reference, Text keeps whatever value it had.
                if (!string.IsNullOrEmpty(Button.DisplayName))
                {
                    Text = Util.ReplaceNewLineWithSpace(Button.DisplayName);
                }
                else if (Button.MenuMacroReference != null)
                {
                    Text = Util.ReplaceNewLineWithSpace(Button.MenuMacroReference.macro.Name);
                }
            }
        }
        #endregion

        #region Delete Node and Context Menu and drag-n-drops.
        /// <summary>
        /// Returns true in every branch, including when the parent matches none of the cases and
        /// nothing is removed.
        /// </summary>
        protected override bool OnDeleteElement()
        {
            if (Parent is CUIRibbonRowNode)
            {
                CUIRibbonRowNode rowNode = Parent as CUIRibbonRowNode;
                if (rowNode.Row != null && Button != null)
                {
                    rowNode.Row.Items.Remove(Button as RibbonItem);
                }
            }
            else if (Parent is CUIRibbonFoldPanelNode)
            {
                CUIRibbonFoldPanelNode foldPanelNode = Parent as CUIRibbonFoldPanelNode;
                if (Button != null)
                {
                    foldPanelNode.FoldPanel.Items.Remove(Button as RibbonItem);
                }
            }
            else if (Parent is CUIRibbonSplitButtonNode)
            {
                CUIRibbonSplitButtonNode splitButtonNode = Parent as CUIRibbonSplitButtonNode;
                if (splitButtonNode.SplitButton != null && Button != null)
                {
                    splitButtonNode.SplitButton.Items.Remove(Button as RibbonItem);
                }
            }
            else if (Parent is CUIWSQuickAccessToolbarNode)
            {
                CUIWSQuickAccessToolbarNode wsqatoolbarNode = Parent as CUIWSQuickAccessToolbarNode;
                // The workspace QAT node does not expose the toolbar as a property, so it is
                // fetched through GetQATToolbar. The removal only happens when that call yields a
                // toolbar.
                QuickAccessToolbar qatoolbar = wsqatoolbarNode.GetQATToolbar();
                if (qatoolbar != null && Button != null)
                {
                    qatoolbar.RibbonItems.Remove(Button as RibbonItem);
                    // After removal the toolbar is flagged modified and listeners are told through
                    // its modified event. The row, fold panel and split button branches do
                    // neither.
                    qatoolbar.SetIsModified();
                    qatoolbar.FireModifiedEvent();
                }
            }
            else if (Parent is CUIQATToolbarNode)
            {
                CUIQATToolbarNode qatoolbarNode = Parent as CUIQATToolbarNode;
                QuickAccessToolbar qatoolbar = qatoolbarNode.QATToolbar;
                if (qatoolbar != null && Button != null)
                {
                    qatoolbar.RibbonItems.Remove(Button as RibbonItem);
                    qatoolbar.SetIsModified();
                    qatoolbar.FireModifiedEvent();
                }
            }
            return true;
        }

        /// <summary>
        /// Every entry uses AllowedDropType.Sibling, so dropped nodes of these types land beside
        /// the button rather than under it. Types not in the list, such as toggle buttons and
        /// data-bound dropdowns, have no entry here.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes = 
        {
             new DropPlayloadType(typeof(CUIRibbonCommandButtonNode), AllowedDropType.Sibling),
             new DropPlayloadType(typeof(CUIRibbonItemSeparatorNode), AllowedDropType.Sibling),
             new DropPlayloadType(typeof(CUIRibbonControlNode), AllowedDropType.Sibling),
             new DropPlayloadType(typeof(CUIRibbonSplitButtonNode), AllowedDropType.Sibling),
             new DropPlayloadType(typeof(CUIRibbonButtonNode), AllowedDropType.Sibling),
             new DropPlayloadType(typeof(CUIRibbonRowPanelNode), AllowedDropType.Sibling),
        
        };
        #endregion

        #region QAT Methods
        protected override void addContextMenuItems(ContextMenu cm)
        {
            // The button counts as on a QAT toolbar if its parent is a CUIQATToolbarNode, or if
            // its parent is a split button whose own parent is one. A workspace QAT parent does
            // not count here.
            bool isQat = (Parent is CUIQATToolbarNode);
            if (!isQat && Parent is CUIRibbonSplitButtonNode)
            {
                CUIRibbonSplitButtonNode splitBtnNode = Parent as CUIRibbonSplitButtonNode;
                if (splitBtnNode != null)
                {
                    isQat = (splitBtnNode.Parent is CUIQATToolbarNode);
                }
            }
            if (isQat)
            {
                // Adds the QAT-only entries: insert a separator, create a new quick-access
                // toolbar, and create a new dropdown.
                this.addEditMenuItem(cm, "CM_InsertSeparator",
                    new EventHandler(this.appendQATToolbarItemSeparator));
                this.addEditMenuItem(cm, "CM_New_QuickAccessToolbar",
                    new EventHandler(cm_NewQATToolbar_Click));
                this.addEditMenuItem(cm, "CM_NewDropdown",
                    new EventHandler(this.appendQATToolbarNewFlyout));
            }
            // Rename, delete, duplicate, copy and paste are added for every command button, QAT or
            // not. Delete is routed to cm_Remove_Click.
            this.addContextMenuRenameDelete(cm, null,
                new EventHandler(this.cm_Remove_Click), true);
            this.addContextMenuDuplicateCopyPaste(cm);
        }

        private void appendQATToolbarItemSeparator(object sender, EventArgs e)
        {
            addQATToolbarItemSeparator(this, this);
        }
        #endregion

    }
}
