/*
 * Presents a RibbonDataBoundDropDown as a tree node. Construction follows the generic control
 * node: when the dropdown has no text of its own, it borrows the name or text of the live ribbon
 * control with the same Id and keeps that text. Deleting the node removes the dropdown from its
 * parent fold panel, row, split button or workspace QAT toolbar. Factory default items on the
 * workspace QAT are refused.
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
    // RibbonDataBoundDropDown
    //
    internal class CUIRibbonDataBoundDropDownNode : CUIRibbonItemNode
    {
        #region Properties and Methods
        public CUIRibbonDataBoundDropDownNode(
            RibbonDataBoundDropDown dataBoundDropDown, 
            CustomizationSection cuiFile
            )
            : base(cuiFile, dataBoundDropDown, NodeTypes.RibbonItem, 
                TreeNodeImageIndex.RibbonControl, null, false)
        {
            // Only GetRibbonControl is tried here. If it returns null and Text is empty, the label
            // is left unset.
            Autodesk.Windows.RibbonItem ribbonCtrl = 
                Autodesk.AutoCAD.Internal.Windows.RibbonContent.GetRibbonControl(
                    dataBoundDropDown.Id);
            // Example: an empty Text, an empty live Name and a live Text of "Styles" give the
            // label Styles. That value is also written to dataBoundDropDown.Text for UpdateLabel
            // to read.
            if (!string.IsNullOrEmpty(dataBoundDropDown.Text))
            {
                Text = dataBoundDropDown.Text;
            }
            else if (ribbonCtrl != null)
            {
                if (!string.IsNullOrEmpty(ribbonCtrl.Name))
                {
                    Text = ribbonCtrl.Name;
                }
                else
                {
                    Text = ribbonCtrl.Text;
                }
                dataBoundDropDown.Text = Text;
            }
        }

        /// <summary>
        /// Null when Tag is not a RibbonDataBoundDropDown.
        /// </summary>
        internal RibbonDataBoundDropDown DataBoundDropDown 
        { 
            get { return Tag as RibbonDataBoundDropDown; } 
        }

        internal override void UpdateLabel()
        {
            if (DataBoundDropDown != null)
            {
                Text = Util.ReplaceNewLineWithSpace(DataBoundDropDown.Text);
            }
        }
        #endregion

        #region Delete Node and Context Menu and drag-n-drops.
        protected override bool OnDeleteElement()
        {
            if (Parent is CUIRibbonFoldPanelNode)
            {
                CUIRibbonFoldPanelNode foldPanelNode = Parent as CUIRibbonFoldPanelNode;
                if (foldPanelNode.FoldPanel != null && DataBoundDropDown != null)
                {
                    foldPanelNode.FoldPanel.Items.Remove(DataBoundDropDown as RibbonItem);
                }
            }
            else if (Parent is CUIRibbonRowNode)
            {
                CUIRibbonRowNode rowNode = Parent as CUIRibbonRowNode;
                if (rowNode.Row != null && DataBoundDropDown != null)
                {
                    rowNode.Row.Items.Remove(DataBoundDropDown as RibbonItem);
                }
            }
            else if (Parent is CUIRibbonSplitButtonNode)
            {
                CUIRibbonSplitButtonNode splitButtonNode = Parent as CUIRibbonSplitButtonNode;
                if (splitButtonNode.SplitButton != null && DataBoundDropDown != null)
                {
                    splitButtonNode.SplitButton.Items.Remove(DataBoundDropDown as RibbonItem);
                }
            }
            else if (Parent is CUIWSQuickAccessToolbarNode)
            {
                // Factory default items on the workspace QAT cannot be deleted: false is returned
                // before the toolbar is touched.
                if (Autodesk.AutoCAD.Internal.Windows.QuickAccessToolbarService.IsDefaultItem(
                        DataBoundDropDown.Id))
                {
                    return false;
                }
                CUIWSQuickAccessToolbarNode wsqatoolbarNode = Parent as CUIWSQuickAccessToolbarNode;
                QuickAccessToolbar qatoolbar = wsqatoolbarNode.GetQATToolbar();
                if (qatoolbar != null && DataBoundDropDown != null)
                {
                    // The toolbar is flagged modified and its modified event fires only on this
                    // path. The fold panel, row and split button branches do neither.
                    qatoolbar.RibbonItems.Remove(DataBoundDropDown as RibbonItem);
                    qatoolbar.SetIsModified();
                    qatoolbar.FireModifiedEvent();
                }
            }
            return true;
        }
        #endregion
    }
}
