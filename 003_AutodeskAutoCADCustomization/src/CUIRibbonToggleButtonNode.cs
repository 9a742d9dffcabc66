/*
 * Shows a RibbonToggleButton as a tree node, labelled with the button's text flattened to one
 * line. Deleting the node removes the button from the fold panel, row, split button or QAT toolbar
 * that its parent node wraps. The node holds no other state and reads the button back from Tag.
 */
using System.Collections.Generic;

using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Interop.Common;
using System.Windows.Forms;

using Autodesk.AutoCAD.Customization;
using Autodesk.Windows;

namespace Autodesk.AutoCAD.Customization
{
    //
    // RibbonToggleButton
    //
    internal class CUIRibbonToggleButtonNode : CUIRibbonItemNode
    {
        #region Properties and Methods
        public CUIRibbonToggleButtonNode(RibbonToggleButton ribbonToggleButton, CustomizationSection cuiFile)
            : base(cuiFile, ribbonToggleButton, NodeTypes.RibbonItem, TreeNodeImageIndex.Command, null, false)
        {
            // Sets the label as soon as the node exists. If Tag is not a RibbonToggleButton, the
            // base constructor's text is kept.
            UpdateLabel();
        }

        /// <summary>
        /// Null when Tag is not a RibbonToggleButton.
        /// </summary>
        internal RibbonToggleButton Button { get { return Tag as RibbonToggleButton; } }

        internal override void UpdateLabel()
        {
            if (Button != null)
            {
                // Multi-line text is flattened so each tree entry stays on one line.
                Text = Util.ReplaceNewLineWithSpace(Button.Text);
            }
        }
        #endregion

        #region Delete Node and Context Menu and drag-n-drops.
        /// <summary>
        /// The first matching parent type decides the collection. The QAT branch removes the item
        /// without marking the toolbar modified or raising its event. True is returned in every
        /// case, even when the parent matches none of the cases.
        /// </summary>
        protected override bool OnDeleteElement()
        {
            if (Parent is CUIRibbonFoldPanelNode)
            {
                CUIRibbonFoldPanelNode foldPanelNode = Parent as CUIRibbonFoldPanelNode;
                if (foldPanelNode.FoldPanel != null && Button != null)
                {
                    foldPanelNode.FoldPanel.Items.Remove(Button as RibbonItem);
                }
            }
            else if (Parent is CUIRibbonRowNode)
            {
                CUIRibbonRowNode rowNode = Parent as CUIRibbonRowNode;
                if (rowNode.Row != null && Button != null)
                {
                    rowNode.Row.Items.Remove(Button as RibbonItem);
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
            else if (Parent is CUIQATToolbarNode)
            {
                CUIQATToolbarNode qatoolbarNode = Parent as CUIQATToolbarNode;
                if (qatoolbarNode.QATToolbar != null && Button != null)
                {
                    qatoolbarNode.QATToolbar.RibbonItems.Remove(Button as RibbonItem);
                }
            }
            return true;
        }
        #endregion
    }
}
