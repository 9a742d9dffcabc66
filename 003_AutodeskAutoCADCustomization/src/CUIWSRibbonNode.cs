/*
 * Shows a workspace's ribbon tabs as a tree node whose Tag is a WSRibbonRoot, with one
 * CUIWSRibbonTabNode child for each entry in its WorkspaceTabs list. Building, cloning, removing
 * and reordering all change that list and the child nodes together, so the tree and the model list
 * stay in the same order. Changes made by cloning and reordering are reported through the parent
 * Workspace's modified event and the section's workspace-modified flag. The Workspace property
 * reads the parent node's Tag, so this node must sit directly under a workspace node.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Drawing;
using Autodesk.AutoCAD.CAD.Ribbon;
using System.Collections;

namespace Autodesk.AutoCAD.Customization
{
    class CUIWSRibbonNode : CUIRibbonContainerTreeNode
    {
        public CUIWSRibbonNode(WSRibbonRoot wsRibbonRoot, CustomizationSection cui)
            : base(cui, wsRibbonRoot, NodeTypes.Unknown, TreeNodeImageIndex.RibbonTabs, "TV_WSRibbonTabs", true)
        {
        }

        /// <summary>
        /// Drops are accepted only from workspace tab nodes and ribbon tab source nodes, and both
        /// are added as children.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes =
                        new DropPlayloadType[] {
                            new DropPlayloadType(typeof(CUIWSRibbonTabNode),AllowedDropType.Child),                                                       
                            new DropPlayloadType(typeof(CUIRibbonTabSourceNode),AllowedDropType.Child)
        };

        internal WSRibbonRoot WorkspaceRibbonRoot
        {
            get { return Tag as WSRibbonRoot; }
        }

        internal Workspace Workspace
        {
            get { return Parent.Tag as Workspace; }
        }

        internal override void PopulateChildNodes()
        {
            // With no ribbon root in the Tag, no children are built.
            if (WorkspaceRibbonRoot == null) return;

            // Counts only unresolved tabs, because it is incremented only in the unresolved
            // branch: the first tab with no TabSource is numbered 0, the next 1, and so on,
            // whatever their positions in the list.
            int ordId = 0;
            foreach (WSRibbonTabSourceReference tabRef in WorkspaceRibbonRoot.WorkspaceTabs)
            {
                CUIWSRibbonTabNode node = new CUIWSRibbonTabNode(tabRef, mCUIFile);
                if(node.WorkspaceTabSourceReference.TabSource == null)
                {
                    // A tab whose source cannot be found gets a label built from two resource
                    // strings, its running number and the menu group it refers to; the format
                    // string decides which of these arguments appear.
                    string nodeText = LocalResources.GetString("WS_TREE_Unresolved_Node_1");
                    string unresolved = LocalResources.GetString("WS_TREE_Unresolved_Node_2");
                    node.Text = string.Format(nodeText,ordId++, "(", unresolved, ":", tabRef.MenuGroup, ")");
                }
                Nodes.Add(node);
                // Children of the tab node are built after it has been added to this node.
                node.PopulateChildNodes();
            }
        }

        /// <summary>
        /// A workspace tab node has its existing reference cloned, and a tab source node has a new
        /// reference created for it. Any other source returns false rather than null. A null clone
        /// returns null and leaves the list unchanged.
        /// </summary>
        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            if (sourceNode == null) return null;

            WSRibbonTabSourceReference clonedTabRef = null;
            if (sourceNode is CUIWSRibbonTabNode)
            {
                CUIWSRibbonTabNode workspaceTabNode = sourceNode as CUIWSRibbonTabNode;
                clonedTabRef = workspaceTabNode.WorkspaceTabSourceReference.Clone();
            }    
            else if (sourceNode is CUIRibbonTabSourceNode)
            {
                CUIRibbonTabSourceNode tabSourceNode = sourceNode as CUIRibbonTabSourceNode;
                clonedTabRef = WSRibbonTabSourceReference.Create(tabSourceNode.TabSource);
            }
            else
                return false;

            //able to clone
            if (clonedTabRef == null)
                return null;

            // The clone is parented to the parent workspace's ribbon root and then added to this
            // node's root list, and a matching node is added, so the model and the tree gain the
            // tab together.
            clonedTabRef.SetParent(this.Workspace.WorkspaceRibbonRoot);            
            WorkspaceRibbonRoot.WorkspaceTabs.Add(clonedTabRef);
            CUIWSRibbonTabNode newWorkspaceTabNode = new CUIWSRibbonTabNode(clonedTabRef, CUIFile);
            this.Nodes.Add(newWorkspaceTabNode);
            newWorkspaceTabNode.PopulateChildNodes();

            // Both the workspace event and the section flag are raised, so the workspace is marked
            // as changed.
            this.Workspace.FireModifiedEvent();
            CUIFile.SetWorkspacesAreModified();

            return newWorkspaceTabNode;
        }

        internal void RemoveTab(CUIWSRibbonTabNode tabNode)
        {
            if (tabNode == null || WorkspaceRibbonRoot == null)
                return;

            // Removes the reference from the model list and then the node from the tree, so the
            // two stay the same. Nothing happens if either the tab node or the root is null.
            WorkspaceRibbonRoot.WorkspaceTabs.Remove(tabNode.WorkspaceTabSourceReference);
            this.Nodes.Remove(tabNode);
        }

        protected override bool EnableContextMenu
        {
            get
            {
                // The menu is turned off only when the tree view's grandparent is a
                // WorkspaceTreeView that is not in populate mode. With any other grandparent it
                // stays on.
                WorkspaceTreeView wrkTreeview = this.TreeView.Parent.Parent as WorkspaceTreeView;
                if (wrkTreeview != null && !wrkTreeview.InPopulateWorkspaceMode)
                    return false;
                else
                    return true;
            }
        }

        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            if (WorkspaceRibbonRoot == null) return null;
            if (WorkspaceRibbonRoot.WorkspaceTabs == null) return null;

            // Reorders the model list first and then rebuilds the children from it, so the node
            // order follows the list.
            base.ReOrderingNodes(WorkspaceRibbonRoot.WorkspaceTabs, nodes, insertionNode, insertAfter);

            FireWorkspaceModifiedEvent();
            rePopulateChildNodes();
            
            return Nodes;
        }

        public void FireWorkspaceModifiedEvent()
        {
            CUIWSRibbonNode nd = this;
            if (nd == null) return;

            Workspace wrk = nd.Workspace;

            if (wrk != null)
                wrk.FireModifiedEvent();

            // The section flag is set even when the parent node holds no Workspace.
            CUIFile.SetWorkspacesAreModified();        
        }
      
        public override void OnShowContextMenu(Point loc)
        {
            // Shows a menu only while the tree view overrides context menus, and that menu holds
            // the single command that exits populate-workspace mode.
            if (MSTreeView.OverrideContextMenu)
            {
                ContextMenu cm = new ContextMenu();
                addMenuItem(cm, "CM_ExitPopulateWorkspace", new EventHandler(cm_ExitWorkspaceMode));
                cm.Show(this.TreeView, loc);
            }
        }
    }
}
