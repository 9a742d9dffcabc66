/*
 * Lists the menu group's tablet menus as numbered child nodes. The TabletMenuCollection held in
 * Tag is the data being edited: reordering and cloning change it directly. After a reorder, the
 * children are rebuilt from it so their numbers follow the new order.
 */
using System.Collections;

namespace Autodesk.AutoCAD.Customization
{
    class CUITabletMenusNode : CUIContainerTreeNode
    {
        public CUITabletMenusNode(TabletMenuCollection root, CustomizationSection cuiFile)
                : base(cuiFile, root, NodeTypes.TabletMenus, TreeNodeImageIndex.TabletMenus, "TV_TabletMenus", true)
        {
        }

        public TabletMenuCollection TabletMenus
        {
            get { return Tag as TabletMenuCollection; }
        }

        internal override System.Windows.Forms.TreeNodeCollection OnReorderingNodes(ArrayList nodes,
                System.Windows.Forms.TreeNode insertionNode, bool insertAfter)
        {
            // Rebuilding after the reorder renumbers every label; for example, moving the third
            // menu to the top makes it number 1.
            System.Windows.Forms.TreeNodeCollection res = reOrderingNodes(this.TabletMenus, nodes, insertionNode, insertAfter);
            rePopulateChildNodes();
            return res;
        }

        internal override void PopulateChildNodes()
        {
            // Numbering starts at 1.
            int idx = 1;
            foreach (TabletMenu tblMenu in TabletMenus)
            {
                CUITabletMenuNode node = new CUITabletMenuNode(tblMenu, idx++, mCUIFile);
                Nodes.Add(node);
                node.PopulateChildNodes();
            }
        }

        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode,
                                             ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            // Clones a dragged tablet menu into this collection. When it is dropped on a tablet
            // menu node, the insertion tag comes from that node, with the second argument true for
            // every drop mode except Top; elsewhere the tag is null. The method always returns
            // null.
            if (sourceNode is CUITabletMenuNode && TabletMenus != null)
            {
                TabletMenu tblMenu = sourceNode.Tag as TabletMenu;
                TabletMenu overTblMenu = null;
                if (nodeOver is CUITabletMenuNode)
                {
                    overTblMenu = CUITreeNode.getInsertionNodeTag(nodeOver, noMode != MultiSelectTreeview.NodeOverMode.Top) as TabletMenu;
                }
                TabletMenus.Clone(tblMenu, overTblMenu);
            }
            return null;
        }

        protected override void addContextMenuItems(System.Windows.Forms.ContextMenu cm)
        {
            addContextMenuDuplicateCopyPaste(cm);
        }

        /// <summary>
        /// Only tablet menu nodes may be dropped in, and only as children.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes =
                new DropPlayloadType[] { new DropPlayloadType(typeof(CUITabletMenuNode), AllowedDropType.Child) 
        };
    }
}
