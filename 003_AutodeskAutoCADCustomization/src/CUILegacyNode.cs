/*
 * Builds the Legacy branch of the customization tree, which gathers the tablet menu, tablet
 * button, screen menu and image tile menu containers of the menu group under one node. The node
 * starts lazy, so PopulateChildNodes only adds a placeholder until the flag is cleared. After that
 * it creates each child container and has each one populate itself. Drag-and-drop clones are not
 * handled here; they go to the matching child container, which is found by its localized label or
 * built on the spot.
 */
using System.Windows.Forms;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Internal;

namespace Autodesk.AutoCAD.Customization
{
    class CUILegacyNode : CUIContainerTreeNode
    {
        public CUILegacyNode(CustomizationSection cuiFile)
                : base(cuiFile, null, NodeTypes.Legacy, TreeNodeImageIndex.Legacy, "TV_Legacy", true)
        {
            // Children are deferred, so the first PopulateChildNodes call only adds the lazy
            // placeholder node.
            mLazyLoad = true;
        }

        /// <summary>
        /// Routes a cloned tablet, screen or image menu to the container that owns that kind of
        /// menu. The container is looked up among Nodes by its localized label. When it is not
        /// there yet, a new container is built over the same menu group collection so the clone
        /// still reaches the data. Any other source node type returns null.
        /// </summary>
        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode,
                                             ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            CUITreeNode theNode = null;
            if (sourceNode is CUITabletMenuNode)
            {
                theNode = MSTreeView.FindTreeNode(LocalResources.GetString("TV_TabletMenus"), this.Nodes) as CUITreeNode;
                if (theNode == null)
                {
                    TabletMenuCollection tblMenus = mCUIFile.MenuGroup.TabletMenus;
                    theNode = new CUITabletMenusNode(tblMenus, mCUIFile);
                }
            }
            else if (sourceNode is CUIScreenMenuNode)
            {
                theNode = MSTreeView.FindTreeNode(LocalResources.GetString("TV_ScreenMenus"), this.Nodes) as CUITreeNode;
                if (theNode == null)
                {
                    ScreenMenuCollection scrnMenus = mCUIFile.MenuGroup.ScreenMenus;
                    theNode = new CUIScreenMenusNode(scrnMenus, mCUIFile);
                }
            }
            else if (sourceNode is CUIImageMenuNode)
            {
                theNode = MSTreeView.FindTreeNode(LocalResources.GetString("TV_ImageTileMenus"), this.Nodes) as CUITreeNode;
                if (theNode == null)
                {
                    ImageMenuCollection imgMenus = mCUIFile.MenuGroup.ImageMenus;
                    theNode = new CUIImageMenusNode(imgMenus, mCUIFile);
                }
            }

            if (theNode != null)
            {
                return theNode.OnCloneNode(sourceNode, nodeOver, noMode, ref mAction, ref cAction);
            }

            return null;
        }

        internal override void PopulateChildNodes()
        {
            // While lazy, stop after the placeholder; the real children are built on a later call
            // once mLazyLoad is false.
            if (mLazyLoad)
            {
                createLazyNode();
                return;
            }

            TabletMenuCollection tblMenus = mCUIFile.MenuGroup.TabletMenus;
            // A collection gets a container only when the menu group has one, and each container
            // fills its own children right after it is added.
            if (tblMenus != null)
            {
                CUITabletMenusNode tblMenusNode = new CUITabletMenusNode(tblMenus, mCUIFile);
                Nodes.Add(tblMenusNode);
                tblMenusNode.PopulateChildNodes();
            }

            ButtonGroupCollection tblBtns = mCUIFile.MenuGroup.DigitizerButtons;
            if (tblBtns != null)
            {
                CUITabletButtonsNode tblBtnsNode = new CUITabletButtonsNode(tblBtns, mCUIFile);
                Nodes.Add(tblBtnsNode);
                tblBtnsNode.PopulateChildNodes();
            }

            // For OEM supress Screen Menus in the Legacy node.
            if (HostApplicationServices.Current == null || (HostApplicationServices.Current != null && !Utils.IsOEM()))
            {
                ScreenMenuCollection scrnMenus = mCUIFile.MenuGroup.ScreenMenus;
                CUIScreenMenusNode scrnMenusNode = new CUIScreenMenusNode(scrnMenus, mCUIFile);
                Nodes.Add(scrnMenusNode);
                scrnMenusNode.PopulateChildNodes();
            }

            ImageMenuCollection imgMenus = mCUIFile.MenuGroup.ImageMenus;
            if (imgMenus != null)
            {
                CUIImageMenusNode imgMenusNode = new CUIImageMenusNode(imgMenus, mCUIFile);
                Nodes.Add(imgMenusNode);
                imgMenusNode.PopulateChildNodes();
            }
        }

        protected override void addContextMenuItems(ContextMenu cm)
        {
            addContextMenuDuplicateCopyPaste(cm);
        }

        /// <summary>
        /// The list is empty, so no node type may be dropped directly onto the Legacy node.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes =
                new DropPlayloadType[0]
        {
        };
    }
}
