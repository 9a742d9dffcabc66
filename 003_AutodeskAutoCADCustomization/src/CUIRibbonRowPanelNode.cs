/*
 * A sub-panel node in the customization tree, wrapping a RibbonRowPanel whose items are ribbon
 * rows. It builds one child node per row and clones dropped rows into itself. Its context menu
 * offers new panels, rows and sub-panels, plus conversion of the sub-panel into a fold panel. That
 * conversion moves the first row's items into a new RibbonFoldPanel and swaps it in at the
 * sub-panel's position, in both the parent row's items and the tree, then repopulates the parent
 * row node. Deleting removes the sub-panel from its parent row, and reordering is handed to
 * parentHandleReordering.
 */
using System;
using System.Collections.Generic;
using System.Text;

using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Interop.Common;
using System.Windows.Forms;
using System.IO;

using Autodesk.AutoCAD.Customization;
using Autodesk.Windows;

namespace Autodesk.AutoCAD.Customization
{
    //
    // RibbonRowPanel (Sub-Panel)
    //
    internal class CUIRibbonRowPanelNode : CUIRibbonContainerTreeNode
    {
        #region Properties and Methods
        public CUIRibbonRowPanelNode(RibbonRowPanel rp, CustomizationSection cuiFile)
            : base(cuiFile, rp, NodeTypes.RibbonRowPanel, TreeNodeImageIndex.RibbonSubPanel, null, false)
        {
        }

        /// <summary>
        /// Null when Tag is not a RibbonRowPanel.
        /// </summary>
        internal RibbonRowPanel RowPanel { get { return Tag as RibbonRowPanel; } }

        internal override void PopulateChildNodes()
        {
            // Rows are numbered from 1, and only RibbonRow items advance the counter. Example:
            // items [row, other, row] give labels built from TV_Row with 1 and 2, and the other
            // item gets no node.
            int index = 1;
            if (RowPanel.Items == null)
            {
                return;
            }
            foreach (RibbonItem ri in RowPanel.Items)
            {
                RibbonRow row = ri as RibbonRow;
                if (row != null)
                {
                    CUIRibbonRowNode rowNode = new CUIRibbonRowNode(row, this.CUIFile);
                    rowNode.Text = String.Format(LocalResources.GetString("TV_Row"), index++);
                    // Each row node fills in its own children before it is attached, so the whole
                    // subtree is built in one pass.
                    rowNode.PopulateChildNodes();
                    this.Nodes.Add(rowNode);
                }
            }
        }

        /// <summary>
        /// Override the OnCloneNode to behave differently than the base class.
        /// </summary>
        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            // Only a row node that carries a row can be cloned into a sub-panel. Anything else
            // returns null and changes nothing.
            CUIRibbonRowNode srcNode = sourceNode as CUIRibbonRowNode;
            if (srcNode == null || srcNode.Row == null)
            {
                return null;
            }
            // The clone is owned by this row panel, copied from the source row, and appended at
            // the end of the panel's items. nodeOver and the drop mode do not affect where it
            // goes.
            RibbonRow cloneNode = new RibbonRow(RowPanel);
            cloneNode.CopyFrom(srcNode.Row);
            RowPanel.Items.Add(cloneNode);

            CUIRibbonRowNode newNode = new CUIRibbonRowNode(cloneNode, CUIFile);
            Nodes.Add(newNode);
            // Marks the row panel modified once both the model and the tree hold the new row. The
            // clone object is returned, not the tree node.
            RowPanel.SetIsModified();
            return cloneNode;
        }
        #endregion

        #region Context Menu and Delete Node
        protected override void addContextMenuItems(ContextMenu cm)
        {
            this.addMenuItemSeparator(cm);

            this.addEditMenuItem(cm, "CM_NewPanel",
                new EventHandler(this.cm_NewRibbonPanel_Click));
            this.addEditMenuItem(cm, "CM_NewRow",
                new EventHandler(this.cm_NewRibbonRow_Click));
            this.addEditMenuItem(cm, "CM_NewSub_Panel",
                new EventHandler(this.cm_NewRibbonSubPanel_Click));
            this.addMenuItemSeparator(cm);
            // Convert is enabled only when CanConvert2FoldPanel passes and editing is enabled.
            this.addMenuItem(cm, "CM_Convert2FoldPanel",
                new EventHandler(this.cm_Convert2FoldPanel_Click),
                this.CanConvert2FoldPanel() && this.IsEditEnable);

            this.addContextMenuRenameDeleteNoSeparator(cm, null, new EventHandler(this.cm_Remove_Click), false);
            this.addContextMenuDuplicateCopyPaste(cm);
        }

        protected override void cm_Remove_Click(object sender, EventArgs e)
        {
            // Removal goes through the tree view's selected-node removal instead of the base
            // handler.
            MSTreeView.RemoveSelectedNodes(true, false);
        }

        protected override bool OnDeleteElement()
        {
            // Removal from the model is only attempted when the parent is a row node. True is
            // returned either way.
            CUIRibbonRowNode rowNode = Parent as CUIRibbonRowNode;
            if (rowNode != null && RowPanel != null)
            {
                rowNode.Row.Items.Remove(RowPanel as RibbonItem);
            }
            return true;
        }

        protected void cm_NewRibbonSubPanel_Click(object sender, EventArgs e)
        {
            if (Parent != null && Parent is CUITreeNode)
            {
                // The parent creates the new sub-panel, so it lands beside this one.
                // CreateNewRibbonRow is called on it straight after, so it starts with a row.
                CUIRibbonRowPanelNode row = (Parent as CUITreeNode).CreateNewRibbonRowPanel();
                if (row != null)
                {
                    row.EnsureVisible();

                    CUIRibbonRowNode rowNode = row.CreateNewRibbonRow();
                    if (rowNode != null)
                    {
                        rowNode.EnsureVisible();
                    }
                }
            }
        }

        protected void cm_Convert2FoldPanel_Click(object sender, EventArgs e)
        {
            // The check is repeated here so the conversion never runs on a sub-panel that does not
            // qualify.
            if (!this.CanConvert2FoldPanel())
                return;
            CUIRibbonRowNode rowNode = this.Parent as CUIRibbonRowNode;
            if (rowNode == null)
                return;
            CustomizationSection cs = RowPanel.CustomizationSection;
            // The fold panel is owned by the parent row, the same container the sub-panel sits in.
            RibbonFoldPanel newFoldPanel = new RibbonFoldPanel(rowNode.Row);
            CUIRibbonFoldPanelNode newNode = new CUIRibbonFoldPanelNode(newFoldPanel, cs);
            RibbonRow firstRow = RowPanel.Items.Count > 0 ? RowPanel.Items[0] as RibbonRow : null;
            if (firstRow != null)
            {
                foreach (RibbonItem ri in firstRow.Items)
                {
                    // Items that expose a ButtonStyle property have it reset, through reflection,
                    // to the zero value of RibbonButtonStyle before they move into the fold panel.
                    // Items without the property move unchanged.
                    System.Reflection.PropertyInfo prop = ri.GetType().GetProperty("ButtonStyle");
                    if (prop != null)
                    {
                        prop.SetValue(ri, default(RibbonButtonStyle), null);
                    }
                    newFoldPanel.Items.Add(ri);
                    newNode.Nodes.Add(CUIRibbonItemNode.Create(cs, ri));
                }
            }
            //now replace this containerNode i.e. sub-panel and addNodes back.
            int index = -1;
            // The model is swapped first: the fold panel takes the sub-panel's index in the parent
            // row's items, so [A, sub-panel, B] becomes [A, fold panel, B]. An index of -1 ends
            // the handler at that point.
            index = rowNode.Row.Items.IndexOf(RowPanel);
            if (-1 == index)
                return;
            rowNode.Row.Items.Remove(index);
            rowNode.Row.Items.Insert(index, newFoldPanel);

            // The tree is then updated the same way, at this node's index among the row node's
            // children, and the row node is repopulated.
            index = rowNode.Nodes.IndexOf(this);
            if (-1 == index)
                return;
            rowNode.Nodes.RemoveAt(index);
            rowNode.Nodes.Insert(index, newNode);
            //// Update the tree node children of the Ribbon Row Node.
            rowNode.rePopulateChildNodes();
            newNode.EnsureVisible();
        }

        protected bool CanConvert2FoldPanel()
        {
            // An empty sub-panel can always convert. A single row converts only if every one of
            // its items passes RibbonFoldPanel.IsValidChildType. Two or more items never convert,
            // and neither does a single item that is not a row.
            if (0 == RowPanel.Items.Count)
                return true;
            if (1 == RowPanel.Items.Count)
            {
                // because a subpanel must have one RibbonRow
                RibbonRow row = RowPanel.Items[0] as RibbonRow;
                if (row == null)
                    return false;

                foreach (RibbonItem ri in row.Items)
                {
                    if (!RibbonFoldPanel.IsValidChildType(ri))
                        return false;
                }
                return true;
            }
            return false;
        }

        internal override TreeNodeCollection OnReorderingNodes(System.Collections.ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            // Reordering inside a sub-panel is delegated to parentHandleReordering with the same
            // arguments.
            return parentHandleReordering(nodes, insertionNode, insertAfter);
        }

        /// <summary>
        /// Row nodes are the only type that may be dropped as a child, which matches a sub-panel
        /// holding rows. All other listed types drop as siblings.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes =
        {
             new DropPlayloadType(typeof(CUIRibbonRowPanelNode), AllowedDropType.Sibling),
             new DropPlayloadType(typeof(CUIRibbonRowNode), AllowedDropType.Child),
             new DropPlayloadType(typeof(CUIRibbonSplitButtonNode), AllowedDropType.Sibling),
             new DropPlayloadType(typeof(CUIRibbonItemSeparatorNode), AllowedDropType.Sibling),
             new DropPlayloadType(typeof(CUIRibbonControlNode), AllowedDropType.Sibling),
             new DropPlayloadType(typeof(CUIRibbonCommandButtonNode), AllowedDropType.Sibling),
             new DropPlayloadType(typeof(CUIRibbonButtonNode), AllowedDropType.Sibling),
             new DropPlayloadType(typeof(CUIRibbonToggleButtonNode), AllowedDropType.Sibling),
             new DropPlayloadType(typeof(CUIRibbonDataBoundDropDownNode), AllowedDropType.Sibling),
        };
        #endregion
    }
}
