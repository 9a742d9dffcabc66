/*
 * Represents a RibbonButton as a node in the customization tree. The node's label comes from the
 * button's text. Deleting the node takes the button out of whichever fold panel, row, split button
 * or QAT toolbar collection its parent tree node wraps. The node keeps no state of its own: the
 * button is read back from Tag on every use.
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
    // RibbonButton
    //
    internal class CUIRibbonButtonNode : CUIRibbonItemNode
    {
        #region Properties and Methods
        public CUIRibbonButtonNode(RibbonButton ribbonButton, CustomizationSection cuiFile)
            : base(cuiFile, ribbonButton, NodeTypes.RibbonItem, TreeNodeImageIndex.Command, null, false)
        {
            // Labels the node from the button's text as soon as it is built. If Tag is not a
            // RibbonButton, Text stays as the base constructor left it.
            UpdateLabel();
        }

        /// <summary>
        /// Null when Tag holds anything other than a RibbonButton, so every member here checks it
        /// before use.
        /// </summary>
        internal RibbonButton Button { get { return Tag as RibbonButton; } }

        internal override void UpdateLabel()
        {
            if (Button != null)
            {
                // Multi-line captions are passed through Util.ReplaceNewLineWithSpace so the tree
                // entry stays on one line.
                Text = Util.ReplaceNewLineWithSpace(Button.Text);
            }
        }
        #endregion

        #region Delete Node and Context Menu and drag-n-drops.
        /// <summary>
        /// The parent node's type decides which collection loses the button. With a parent of any
        /// other type nothing is removed, yet true is still returned.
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
            if (Parent is CUIRibbonRowNode)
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
