/*
 * Tree node for a ribbon tab source that sits under a tab selector node. It takes its label from
 * the tab's Name, falling back to Text with newlines flattened. Reordering works only among
 * siblings of the same type. Deleting it removes the tab's ElementID from the selector.
 */
namespace Autodesk.AutoCAD.Customization
{
    using System;
    using System.Collections;
    using System.Windows.Forms;

    internal class CUIRibbonTabNode : CUIRibbonContainerTreeNode
    {
        /// <summary>
        /// Accepts other tabs and source tabs, both only as siblings.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
        {
            new DropPlayloadType(typeof(CUIRibbonTabNode), AllowedDropType.Sibling),
            new DropPlayloadType(typeof(CUIRibbonTabSourceNode), AllowedDropType.Sibling)
        };

        public CUIRibbonTabNode(RibbonTabSource tabSource, CustomizationSection cuiFile) : 
            base(cuiFile, tabSource, NodeTypes.RibbonTab , TreeNodeImageIndex.RibbonTab, null, true)
        {
            UpdateLabel();
        }

        /// <summary>
        /// Leaves the text unchanged when the Tag is not a RibbonTabSource.
        /// </summary>
        internal override void UpdateLabel()
        {
            if (TabSource == null)
                return;

            this.Text = Util.ReplaceNewLineWithSpace(!string.IsNullOrEmpty(TabSource.Name) ? 
                TabSource.Name : TabSource.Text);
        }

        internal RibbonTabSource TabSource
        {
            get { return Tag as RibbonTabSource; }
        }

        protected override void addContextMenuItems(ContextMenu cm)
        {
            addContextMenuRenameDelete(cm, null, new EventHandler(cm_Remove_Click), true);
        }

        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            if (insertionNode.GetType() == this.GetType())
                return parentHandleReordering(nodes, insertionNode, insertAfter);

            return null;
        }
        
        protected override void cm_Remove_Click(object sender, EventArgs e)
        {
            MSTreeView.RemoveSelectedNodes(true, false);
        }

        /// <summary>
        /// Only the selector's list is changed; the tab source stays in the file. True is returned
        /// even when the parent is not a selector.
        /// </summary>
        protected override bool OnDeleteElement()
        {
            CUIRibbonTabSelectorNode tabSelectorNode = this.Parent as CUIRibbonTabSelectorNode;
            if (tabSelectorNode != null)
            {
                if (this.TabSource != null)
                    tabSelectorNode.TabSelector.Remove(this.TabSource.ElementID);
            }

            return true;
        }
    }
}
