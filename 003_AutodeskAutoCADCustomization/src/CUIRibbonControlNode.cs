/*
 * Wraps a RibbonControlBase, such as a control inside a text dropdown on the QAT, in a tree node.
 * When the control has no text of its own, the constructor looks up the live ribbon control by Id,
 * first among ribbon controls and then among QAT controls. It copies that control's name or text
 * to the node and back into the control, so later UpdateLabel calls can read it from the control.
 * Deleting removes the control from its parent row, split button or QAT toolbar, but a factory
 * default item on the workspace QAT is refused.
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
    // RibbonControlBase (QAT containers like Text dropdown)
    //
    internal class CUIRibbonControlNode : CUIRibbonItemNode
    {
        #region Properties and Methods
        public CUIRibbonControlNode(RibbonControlBase ribbonControl, CustomizationSection cuiFile)
            : base(cuiFile, ribbonControl, NodeTypes.RibbonItem, TreeNodeImageIndex.RibbonControl, null, false)
        {
            // The live control is found by the customization control's Id. A null result leads to
            // the second lookup below.
            Autodesk.Windows.RibbonItem ribbonCtrl = 
                Autodesk.AutoCAD.Internal.Windows.RibbonContent.GetRibbonControl(ribbonControl.Id);
            if (ribbonCtrl == null)
            {
                //for controls in e.g. text dropdown use this method to get the control
                ribbonCtrl = 
                    Autodesk.AutoCAD.Internal.Windows.RibbonContent.GetNonZeroDocumentQATControl(
                        ribbonControl.Id);
            }
            // Label order is the control's own Text, then the live control's Name, then its Text.
            // Example: an empty Text and a live Name of "Layer" give the label Layer. If no live
            // control is found and Text is empty, the label is left unset. This path does not
            // replace newlines the way UpdateLabel does.
            if (!string.IsNullOrEmpty(ribbonControl.Text))
            {
                Text = ribbonControl.Text;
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
                // Writing the label back stores it on the control, so UpdateLabel, which reads
                // Control.Text, shows the same name later.
                ribbonControl.Text = Text;
            }
        }

        /// <summary>
        /// Null when Tag is not a RibbonControlBase.
        /// </summary>
        internal RibbonControlBase Control { get { return Tag as RibbonControlBase; } }

        internal override void UpdateLabel()
        {
            if (Control != null)
            {
                Text = Util.ReplaceNewLineWithSpace(Control.Text);
            }
        }
        #endregion

        #region Delete Node and Context Menu and drag-n-drops.
        /// <summary>
        /// Returns false only for a default item on the workspace QAT. Every other path returns
        /// true, even when nothing is removed.
        /// </summary>
        protected override bool OnDeleteElement()
        {
            if (Parent is CUIRibbonRowNode)
            {
                CUIRibbonRowNode rowNode = Parent as CUIRibbonRowNode;
                if (rowNode.Row != null && Control != null)
                {
                    rowNode.Row.Items.Remove(Control as RibbonItem);
                }
            }
            else if (Parent is CUIRibbonSplitButtonNode)
            {
                CUIRibbonSplitButtonNode splitButtonNode = Parent as CUIRibbonSplitButtonNode;
                if (splitButtonNode.SplitButton != null && Control != null)
                {
                    splitButtonNode.SplitButton.Items.Remove(Control as RibbonItem);
                }
            } 
            else if (Parent is CUIWSQuickAccessToolbarNode)
            {
                //do not allow deleting a default (factory) QAT item
                if (Autodesk.AutoCAD.Internal.Windows.QuickAccessToolbarService.IsDefaultItem(
                    Control.Id))
                {
                    return false;
                }
                CUIWSQuickAccessToolbarNode wsqatoolbarNode = Parent as CUIWSQuickAccessToolbarNode;
                QuickAccessToolbar qatoolbar = wsqatoolbarNode.GetQATToolbar();
                if (qatoolbar != null && Control != null)
                {
                    // The workspace toolbar comes from GetQATToolbar. After removal the toolbar is
                    // flagged modified and its modified event fires.
                    qatoolbar.RibbonItems.Remove(Control as RibbonItem);
                    qatoolbar.SetIsModified();
                    qatoolbar.FireModifiedEvent();
                }
            } 
            else if (Parent is CUIQATToolbarNode)
            {
                CUIQATToolbarNode qatoolbarNode = Parent as CUIQATToolbarNode;
                QuickAccessToolbar qatoolbar = qatoolbarNode.QATToolbar;
                if (qatoolbar != null && Control != null)
                {
                    qatoolbar.RibbonItems.Remove(Control as RibbonItem);
                    qatoolbar.SetIsModified();
                    qatoolbar.FireModifiedEvent();
                }
            }
            return true;
        }

        /// <summary>
        /// Every entry is a sibling drop. Compared with the command button's table, this list also
        /// accepts toggle buttons and data-bound dropdowns.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes = 
        {
             new DropPlayloadType(typeof(CUIRibbonControlNode), AllowedDropType.Sibling),
             new DropPlayloadType(typeof(CUIRibbonCommandButtonNode), AllowedDropType.Sibling),
             new DropPlayloadType(typeof(CUIRibbonSplitButtonNode), AllowedDropType.Sibling),
             new DropPlayloadType(typeof(CUIRibbonButtonNode), AllowedDropType.Sibling),
             new DropPlayloadType(typeof(CUIRibbonItemSeparatorNode), AllowedDropType.Sibling),
             new DropPlayloadType(typeof(CUIRibbonRowPanelNode), AllowedDropType.Sibling),
             new DropPlayloadType(typeof(CUIRibbonToggleButtonNode), AllowedDropType.Sibling),
             new DropPlayloadType(typeof(CUIRibbonDataBoundDropDownNode), AllowedDropType.Sibling),
        };
        #endregion

    }
}
