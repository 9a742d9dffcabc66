/*
 * Shows one tablet menu as a tree node labeled with its position in the parent list, with one
 * child node per row of the menu. A label refresh rebuilds the rows, and deleting the node removes
 * the menu from the parent's TabletMenuCollection.
 */
using System;
using System.Collections;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
    class CUITabletMenuNode : CUIContainerTreeNode
    {
        public CUITabletMenuNode(TabletMenu tblMenu, int idx, CustomizationSection cuiFile)
            : base(cuiFile, tblMenu, NodeTypes.TabletMenu, TreeNodeImageIndex.TabletMenus, null, false)
        {
            string relevantText = LocalResources.GetString("TV_TabletMenu");
            // The idx comes from the parent list, which numbers menus from 1, and is filled into
            // the TV_TabletMenu format.
            Text = string.Format(relevantText, idx);
        }

        public new TabletMenu Tag
        {
            get { return base.Tag as TabletMenu; }
            set { base.Tag = value; }
        }

        internal override void UpdateLabel()
        {
            // A label refresh rebuilds the row children and leaves Text unchanged.
            rePopulateChildNodes();
        }

        internal override void PopulateChildNodes()
        {
            TabletMenu tblMenu = Tag;
            int cols = tblMenu.Columns;
            int rows = tblMenu.Rows;
            int idx = 0;
            // One node is created per row, numbered from 0; a menu with 0 rows gets no children.
            for (int i = 0; i < rows; i++)
            {
                CUITabletMenuRowNode node = new CUITabletMenuRowNode(idx++, mCUIFile, tblMenu);
                Nodes.Add(node);
                node.PopulateChildNodes();
            }
        }

        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            return parentHandleReordering(nodes, insertionNode, insertAfter);
        }

        protected override void addContextMenuItems(ContextMenu cm)
        {
            addMenuItem(cm, "CM_Delete", new EventHandler(cm_Remove_Click), IsEditEnable);
            addContextMenuDuplicateCopyPaste(cm);
        }

        internal override void cm_Paste_Click(object sender, EventArgs e)
        {
            DoPaste(sender, e, true);
        }

        protected override bool OnDeleteElement()
        {
            TabletMenuCollection tabletCol = Parent.Tag as TabletMenuCollection;

            // The menu is removed only when the parent collection still contains it.
            if (tabletCol.Contains(Tag))
            {
                tabletCol.Remove(Tag);
                return true;
            }

            return false;
        }

        public static DropPlayloadType[] AllowedDragDropPayLoadTypes =
                new DropPlayloadType[] { new DropPlayloadType(typeof(CUITabletMenuNode), AllowedDropType.Sibling)
        };
    }
}
