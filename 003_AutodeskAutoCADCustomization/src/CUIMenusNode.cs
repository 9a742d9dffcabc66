/*
 * Acts as the tree container for a customization file's pull-down menus, with a PopMenuCollection
 * in its tag. It starts in lazy-load mode, where PopulateChildNodes only calls createLazyNode.
 * Once that mode is left, it adds a CUIMenuNode for each menu that has a PopAlias, and each of
 * those nodes fills its own children. Drag-and-drop clones of menus, sub-menus and menu items
 * become new PopMenu objects in the file and are passed to addToWorkspaces. Populate-workspace
 * mode is forwarded to every child menu node through matching enter and exit calls.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using AcQuery;
using AcCui;
using Autodesk.AutoCAD.Windows;

namespace Autodesk.AutoCAD.Customization 
{
	public class CUIMenusNode : CUIContainerTreeNode
	{
	    public CUIMenusNode(PopMenuCollection popMenus, CustomizationSection cuiFile)
            : base(cuiFile, popMenus, NodeTypes.Menus, TreeNodeImageIndex.Menus, "TV_Menus", true )
	    {
            mLazyLoad = true;

        }


        /// <summary>
        /// Lazy-load mode is left first. In that mode the children are only what createLazyNode
        /// added, not one CUIMenuNode per menu, and the loop below casts every child to
        /// CUIMenuNode.
        /// </summary>
        public void EnterPopulateWorkspaceMode(Workspace ws)
        {
            if (mLazyLoad)
            {
                exitLazyLoadMode();
            }
            foreach (CUIMenuNode node in Nodes)
            {
               node.EnterPopulateWorkspaceMode(ws);
            }

        }

        public void ExitPopulateWorkspaceMode()
        {
            foreach (CUIMenuNode node in Nodes)
            {
                node.ExitPopulateWorkspaceMode();
            }
        }

        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            CUISubMenuNode smNode = sourceNode as CUISubMenuNode;
            CUIMenuItemNode miNode = sourceNode as CUIMenuItemNode;
            CUIMenuItemSeparatorNode msNode = sourceNode as CUIMenuItemSeparatorNode;
            CUIMenuNode pmNode = sourceNode as CUIMenuNode;
            CustomizationElement newPopMenuOrItem = null;
            // Dropping on this container itself clones with a null target. Dropping over a child
            // uses that child's tag as the insertion point, and the second argument is true for
            // every drop mode except Top.
            object thisTag = (nodeOver != this)? CUITreeNode.getInsertionNodeTag(nodeOver, (noMode!= MultiSelectTreeview.NodeOverMode.Top)) : null;
            // The sub-menu test comes before the menu test, so a source that matches both casts
            // takes the sub-menu path.
            if (smNode != null)
            {
                PopMenu pm = smNode.PopMenu;
                PopMenu newPopMenu = mCUIFile.MenuGroup.PopMenus.Clone(pm, thisTag as PopMenu, ref cAction);
                if (newPopMenu != null)
                {
                    // The clone's aliases are replaced by a single fresh one from NextAlias, so it
                    // does not share the source menu's alias.
                    newPopMenu.Aliases.Clear();
                    newPopMenu.Aliases.Add(mCUIFile.MenuGroup.PopMenus.NextAlias(false));
                }
                newPopMenuOrItem = newPopMenu;
                addToWorkspaces(newPopMenuOrItem);

            }
            else if (miNode != null || msNode != null)
            {
                PopMenuItem item = miNode != null ? miNode.Tag as PopMenuItem : 
                                              (msNode != null ? msNode.Tag  as PopMenuItem : null );
                // A lone item or separator needs a menu to hold it, so a new PopMenu is created
                // and added to workspaces. The method then returns the cloned item, not that menu.
                PopMenu popMenu = mCUIFile.CreatePopMenu(true);
                //Special case where there is no pmenu
                addToWorkspaces(popMenu);
               
                
                newPopMenuOrItem = popMenu.PopMenuItems.Clone(item as PopMenuItemBase,  thisTag as PopMenuItemBase);

            }
            else if (pmNode != null)
            {
                newPopMenuOrItem = mCUIFile.MenuGroup.PopMenus.Clone(pmNode.Tag as PopMenu, thisTag as PopMenu, ref cAction);
                addToWorkspaces(newPopMenuOrItem);
            }


            return newPopMenuOrItem;
        
        }

        internal override TreeNodeCollection OnReorderingNodes(System.Collections.ArrayList nodes, System.Windows.Forms.TreeNode insertionNode, bool insertAfter)
        {
            var pms = this.Tag as PopMenuCollection;
            return reOrderingNodes(pms, nodes, insertionNode, insertAfter);
        }

        internal override void PopulateChildNodes()
	    {
            if (mLazyLoad)
                createLazyNode();
            else
            {
                PopMenuCollection pms = this.Tag as PopMenuCollection;

                foreach (PopMenu pm in pms)
                {
                    // Menus without a PopAlias are skipped; the inline comment names popup and
                    // context menus as the ones left out.
                    if (pm.PopAlias != null)
                    {
                        // won't include popup & context menu
                        CUIMenuNode newnode = new CUIMenuNode(pm, mCUIFile, null);
                        newnode.PopulateChildNodes();
                        Nodes.Add(newnode);
                    }
                }
            }
	    }
	
		protected override void addContextMenuItems(ContextMenu cm)
		{
			addMenuItemSeparator(cm);

			addEditMenuItem(cm, "CM_NewMenu", new EventHandler(cm_NewMenu_Click));

            addContextMenuRenameDelete(cm, null, null, false);

			addContextMenuDuplicateCopyPaste(cm); // PopMenu can be copped and pasted as item in a menu

		}

        /// <summary>
        /// Items and separators are registered with AllowedDropType.Stop, while whole menus and
        /// sub-menus are registered with AllowedDropType.Child.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes =
        new DropPlayloadType[] {
            new DropPlayloadType(typeof(CUIMenuItemNode), AllowedDropType.Stop),
            new DropPlayloadType(typeof(CUIMenuItemSeparatorNode), AllowedDropType.Stop),
            new DropPlayloadType(typeof(CUIMenuNode), AllowedDropType.Child),
            new DropPlayloadType(typeof(CUISubMenuNode), AllowedDropType.Child),
           };

	}
}
