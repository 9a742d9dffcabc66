/*
 * Root node of a file's ribbon tab sources, with one CUIRibbonTabSourceNode child per tab. It can
 * fill its children lazily, and it forwards populate-workspace mode to every child. It also clones
 * dropped tabs into the collection, creates and names new tabs, and adds or removes a tab's
 * references across all workspaces of the top-level file. Every data change ends with the ribbon
 * marked as modified, and usually a rebuild of the affected nodes.
 */
namespace Autodesk.AutoCAD.Customization
{
    using System;
    using System.Collections;
    using System.Windows.Forms;

    internal class CUIRootRibbonTabsNode : CUIRibbonContainerTreeNode
    {
        /// <summary>
        /// Only source tabs may be dropped here, as children.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
        {
            new DropPlayloadType(typeof(CUIRibbonTabSourceNode), AllowedDropType.Child)
        };

        public CUIRootRibbonTabsNode(RibbonTabSourceCollection tabSources, CustomizationSection cuiFile) : base(cuiFile, tabSources, NodeTypes.RibbonTabSet, TreeNodeImageIndex.RibbonTabs, "TV_RibbonTabs", true)
        {
        }

        internal RibbonTabSourceCollection TabSources { get { return Tag as RibbonTabSourceCollection; } }

        /// <summary>
        /// Lazy mode must end first so that real tab nodes exist; the loop casts every child to
        /// CUIRibbonTabSourceNode.
        /// </summary>
        public void EnterPopulateWorkspaceMode(Workspace ws)
        {
            if (mLazyLoad)
                exitLazyLoadMode();

            foreach (CUIRibbonTabSourceNode node in Nodes)
                node.EnterPopulateWorkspaceMode(ws);
        }

        public void ExitPopulateWorkspaceMode()
        {
            foreach (CUIRibbonTabSourceNode node in Nodes)
                node.ExitPopulateWorkspaceMode();
        }

        /// <summary>
        /// Each tab node fills its own panel children before it is attached.
        /// </summary>
        private void PopulateChildNodesWorker()
        {
            if (TabSources == null)
                return;

            foreach (RibbonTabSource tabSource in TabSources)
            {
                CUIRibbonTabSourceNode tabSourceNode = new CUIRibbonTabSourceNode(tabSource, mCUIFile);
                tabSourceNode.PopulateChildNodes();
                Nodes.Add(tabSourceNode);
            }
        }

        /// <summary>
        /// An empty or missing collection creates no children at all; in lazy mode only a
        /// placeholder is created.
        /// </summary>
        internal override void PopulateChildNodes()
        {
            if (TabSources != null && TabSources.Count > 0)
            {
                if (mLazyLoad)
                    createLazyNode();
                else
                    PopulateChildNodesWorker();
            }
        }

        public TreeNodeCollection RibbonTabNodes
        {
            get { return Nodes; }
        }

        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction,  ref ContainerCloneAction cAction)
        {
            if (sourceNode == null) 
                return null;

            RibbonTabSource clonedTabSource = null;
            
            CUIRibbonTabSourceNode tabSourceNode = sourceNode as CUIRibbonTabSourceNode;
            // For a non-tab node, such as a panel, the drop is handed to the tab node under the
            // cursor; with no such tab it returns null.
            if (tabSourceNode == null) //may not be coming from within the same CUI tree
            {
                tabSourceNode = nodeOver as CUIRibbonTabSourceNode;
                if (tabSourceNode == null)
                    return null;

                return tabSourceNode.OnCloneNode(sourceNode, nodeOver, noMode, ref mAction, ref cAction);
            }

            RibbonTabSource tabSource = tabSourceNode.TabSource;
            if (tabSource == null)
                return null;

            clonedTabSource = new RibbonTabSource(CUIFile.MenuGroup.RibbonRoot);
            clonedTabSource.CopyFrom(tabSource);
            
            string sCopyOf = LocalResources.GetString("TV_CopyOf");
            // For copies, not full clones, Text is formatted with the copy-of resource. Name gets
            // the same treatment, or takes the new Text when Name is empty.
            if (cAction != ContainerCloneAction.Clone)
            {
                clonedTabSource.Text = string.Format(sCopyOf, clonedTabSource.Text);
                if(!string.IsNullOrEmpty(clonedTabSource.Name))
                    clonedTabSource.Name = string.Format (sCopyOf, clonedTabSource.Name);
                else
                    clonedTabSource.Name = clonedTabSource.Text;
            }

            // Over a tab source, insert at its index, or one past it when dropped on its bottom
            // half. An empty tree or the root appends. Any other target returns null before the
            // collection is changed.
            if (this.Nodes.Count > 0 && nodeOver != null && !(nodeOver is CUIRootRibbonTabsNode))
            {
                if (nodeOver is CUIRibbonTabSourceNode)
                {
                    int iPos = CUIFile.MenuGroup.RibbonRoot.RibbonTabSources.IndexOf(nodeOver.Tag as RibbonTabSource);

                    if (noMode == MultiSelectTreeview.NodeOverMode.Bottom)
                        ++iPos;

                    CUIFile.MenuGroup.RibbonRoot.RibbonTabSources.Insert (iPos, clonedTabSource);
                }
                else
                    return null;
            }
            else
                CUIFile.MenuGroup.RibbonRoot.RibbonTabSources.Add(clonedTabSource);

            this.Ribbon.SetIsModified();

            //Clone tab with associated panels
            if (cAction == ContainerCloneAction.Clone && clonedTabSource != null)
                GetRibbonPanelsNode().rePopulateChildNodes();

            GetRibbonTabsNode().rePopulateChildNodes();
            return clonedTabSource;
        }

        /// <summary>
        /// Reorders the collection itself, then rebuilds all tab nodes from it.
        /// </summary>
        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            ReOrderingNodes(TabSources, nodes, insertionNode, insertAfter);
            rePopulateChildNodes();
            this.Ribbon.SetIsModified();
            return Nodes;
        }

        /// <summary>
        /// Removes from data and tree together; does nothing when the file has no ribbon root.
        /// </summary>
        public void RemoveTab(CUIRibbonTabSourceNode tabNode)
        {
            if (CUIFile.MenuGroup.RibbonRoot == null)
                return;

            CUIFile.MenuGroup.RibbonRoot.RibbonTabSources.Remove(tabNode.TabSource);
            Nodes.Remove(tabNode);
            this.Ribbon.SetIsModified();
        }

        protected override void addContextMenuItems(ContextMenu cm)
        {
            //Add new Source Tab
            addMenuItemSeparator(cm);
            addEditMenuItem(cm, "CM_NewTab", new EventHandler(cm_NewTab_Click));
            addContextMenuRenameDelete(cm, null, null, false);
        }

        void cm_NewTab_Click(object sender, EventArgs e)
        {
            CreateNewRibbonTab();
        }

        /// <summary>
        /// Order: end lazy mode, put the node after the last tab, set default names, and set the
        /// one-shot flag so the rename in label edit also sets Text. The tab is then added to the
        /// data collection, which places it last, matching its node position.
        /// </summary>
        public void CreateNewRibbonTab()
        {
            this.exitLazyLoadMode();

            RibbonRoot root = CUIFile.MenuGroup.RibbonRoot;

            if (root == null)
                return;

            RibbonTabSource tabSource = new RibbonTabSource(mCUIFile.MenuGroup.RibbonRoot);

            CUIRibbonTabSourceNode tabSourceNode = new CUIRibbonTabSourceNode(tabSource, mCUIFile);

            TreeNodeCollection tabSourceNodes = Nodes;
            CUITreeNode.insertAfterNode(tabSourceNodes, tabSourceNode, tabSourceNodes.Count == 0 ? null : tabSourceNodes[tabSourceNodes.Count - 1]);

            string strNewTab = LocalResources.GetString("CM_NewTab");

            // set default names
            tabSource.Text = strNewTab;
            tabSource.Name = strNewTab;
            tabSourceNode.Text = strNewTab;
            tabSourceNode.mUpdateTitleToo = true;

            //Set to visible to force redraw (workaround for AutoCAD 2009 treeview bug)
            tabSourceNode.EnsureVisible();

            this.startLabelEdit(tabSourceNode);

            //Add the tab to source tabs
            root.RibbonTabSources.Add(tabSource);
            this.Ribbon.SetIsModified();
        }

        /// <summary>
        /// Returns false for a null node or tab, or when the top-level file is read-only; otherwise
        /// it changes every workspace of that file.
        /// </summary>
        internal bool AddRemoveTabToWorkspaces(CUIRibbonTabSourceNode cuiRibbonTabNode, bool add)
        {
            // returns true if successful, false if error
            if (cuiRibbonTabNode == null || cuiRibbonTabNode.TabSource == null)
                return false;

            CustomizationSection cui = mCUIFile;
            // The top-level file is the parent when there is one, else this file itself.
            CustomizationSection parentCUI = (cui.ParentCUI != null) ? cui.ParentCUI : cui; // top level CUI

            if (parentCUI.ReadOnly)
                return false;


            foreach (Workspace ws in parentCUI.Workspaces)
            {
                if (add)
                {
                    // Adding creates one new reference per workspace.
                    WSRibbonTabSourceReference tabSrcRef = WSRibbonTabSourceReference.Create(cuiRibbonTabNode.TabSource);
                    if (tabSrcRef != null)
                    {
                        tabSrcRef.Parent = ws.WorkspaceRibbonRoot;
                        ws.WorkspaceRibbonRoot.WorkspaceTabs.Add(tabSrcRef);
                    }
                }
                else
                {
                    for (int i = 0; i < ws.WorkspaceRibbonRoot.WorkspaceTabs.Count; i++)
                    {
                        WSRibbonTabSourceReference curTabSrcRef = ws.WorkspaceRibbonRoot.WorkspaceTabs[i];
                        // Matches by ordinal group name and tab id, so every copy of the tab is
                        // removed.
                        if (string.CompareOrdinal(curTabSrcRef.MenuGroup, cuiRibbonTabNode.TabSource.MenuGroup.Name) == 0
                            && string.CompareOrdinal(curTabSrcRef.TabId, cuiRibbonTabNode.TabSource.ElementID) == 0)
                        {
                            // Remove tab
                            ws.WorkspaceRibbonRoot.WorkspaceTabs.Remove(curTabSrcRef);
                            // Stepping back re-examines the index that the next element shifts
                            // into. For example, with matches at 2 and 3, removing 2 moves the old
                            // 3 to 2, and --i then ++i checks it.
                            --i;
                        }
                    }
                }
            }
            // Only the current workspace fires its modified event, even though all workspaces may
            // have changed.
            if (MainForm.WSCURRENT != null)
                MainForm.WSCURRENT.FireModifiedEvent();
            return true;
        }
    }
}
