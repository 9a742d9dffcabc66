/*
 * Lists the menus a workspace includes, as a container whose tag is the workspace's
 * WorkspacePopMenuCollection. Filling it resolves each visible entry to a PopMenu through the
 * customization file named by the entry's MenuGroup. Entries that fail to resolve still get a
 * numbered placeholder node, while resolved sub-menus without a PopAlias are not shown. Dropping a
 * menu or workspace-menu node here creates an entry in the parent workspace. Reordering fires that
 * workspace's Modified event before the order changes.
 */
using System;
using System.Collections;
using System.Text;
using System.Windows.Forms;
using AcQuery;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Windows;

namespace Autodesk.AutoCAD.Customization
{
    class CUIWSMenusNode : CUIContainerTreeNode
    {
        public CUIWSMenusNode(WorkspacePopMenuCollection wsPopMenus, CustomizationSection cuiFile)
            : base(cuiFile, wsPopMenus, NodeTypes.Menus, TreeNodeImageIndex.Menus, "TV_Menus", true)
        {
        }

        internal WorkspacePopMenuCollection WorkspacePopMenus { get { return Tag as WorkspacePopMenuCollection; } }

        internal override  TreeNodeCollection OnReorderingNodes(System.Collections.ArrayList nodes, System.Windows.Forms.TreeNode insertionNode, bool insertAfter)
        {
            // Modified is raised even though nothing is renamed, so listeners such as
            // CUIWorkspaceNode's label handler still run on a reorder.
            Workspace ws = WorkspacePopMenus.Owner;
            if (ws != null)
                ws.FireModifiedEvent();

            return reOrderingNodes(WorkspacePopMenus, nodes, insertionNode, insertAfter);

       }

        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            CUIMenuNode pmNode = sourceNode as CUIMenuNode;
            CUIWSMenuNode wsNode = sourceNode as CUIWSMenuNode;
            // The target workspace comes from the parent node's tag, so this container must sit
            // directly under a workspace node.
            Workspace ws = (Parent.Tag as Workspace);
                if (wsNode != null)
                {
                    WorkspacePopMenu wsPopMenu = wsNode.Tag as WorkspacePopMenu;
                    // The PopMenu is looked up in the source node's own file, since a workspace
                    // entry may point into a file other than this one.
                    PopMenu pm =  sourceNode.CUIFile.getPopMenu(wsPopMenu.PopMenuID);
                    if (pm != null)
                        return mCUIFile.CreateWSPop(ws, pm, sourceNode.CUIFile.MenuGroupName);
                }
                if (pmNode != null)
                {
                    var pm = sourceNode.Tag as PopMenu;
                    if (pm != null) 
                    {
                        var nWsMenu = mCUIFile.CreateWSPop(ws, pm, sourceNode.CUIFile.MenuGroupName);
                        if (nWsMenu == null)
                        {
                            // When CreateWSPop gives null, FindWSPop searches for the workspace's
                            // existing entry for the menu, using the name of the menu's parent.
                            nWsMenu = mCUIFile.FindWSPop(ws, pm, pm.Parent.Name);
                        }
                        if (nWsMenu != null)
                            nWsMenu.Display = 1;
                    }
                    
                }
            return null;
        }

        protected override bool EnableContextMenu
        {
            get
            {
                WorkspaceTreeView wsView = TreeView.Parent.Parent as WorkspaceTreeView;
                if (wsView != null && !wsView.InPopulateWorkspaceMode)
                    return false;
                return true;
            }
        }

        internal override void PopulateChildNodes()
        {
            if (WorkspacePopMenus != null && WorkspacePopMenus != null)
            {
                int unresolvedCount = 0;
                foreach (WorkspacePopMenu wm in WorkspacePopMenus)
                {
                    // don't show hidden wsMenus
                    if (wm.Display != 0)  
                    {
                        PopMenu pm = null;
                        CustomizationSection cui = cuiFileFromGroup(wm.MenuGroup);
                        if (cui != null)
                        {
                            pm = cui.getPopMenu(wm.PopMenuID);
                        }

                        if (pm == null) // unresolbved
                        {
                            CUIWSMenuNode newNode = new CUIWSMenuNode(wm, mCUIFile);
                            Nodes.Add(newNode);
                            // The pre-increment numbers placeholders from 1. For example, two
                            // unresolved entries in group G get labels with counts 1 and 2, each
                            // ending with G in parentheses.
                            newNode.Text = LocalResources.GetString("WS_TREE_Unresolved_Node_1") + " " + ++unresolvedCount + " (" + LocalResources.GetString("WS_TREE_Unresolved_Node_2") +": " + wm.MenuGroup + ")";
                        }
                        else if (pm.PopAlias != null) // hide submenus - only add main menus
                        {
                            CUIWSMenuNode newNode = new CUIWSMenuNode(wm, mCUIFile);
                            Nodes.Add(newNode);
                            // Ampersands are stripped from the menu name, so "&File" shows as
                            // "File".
                            newNode.Text = pm.Name.Replace("&", "");
                            newNode.UpdateLabel();
                        }
                        
                    }
                }
            }
        }

        /// <summary>
        /// Workspace-menu nodes and menu nodes are both accepted only as children of this
        /// container.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes =
        new DropPlayloadType[] {
            new DropPlayloadType(typeof(CUIWSMenuNode), AllowedDropType.Child),
            new DropPlayloadType(typeof(CUIMenuNode), AllowedDropType.Child),
        };
        
    }
}
