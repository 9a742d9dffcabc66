/*
 * Tree nodes for ribbon panels and tabs: a panel referenced by a source tab, a panel listed in a
 * workspace tab, and a workspace tab itself. Each node keeps its data object in Tag and builds its
 * label from that object. A label prefers the Name over the Text and turns newlines into spaces.
 * Objects are resolved first in the node's own menu group, then across every section from
 * MainForm.GetCustomizationSections. CUIWSRibbonTabNode builds its children from either the
 * workspace panel list or the tab source's items. When it reorders or deletes, it edits the
 * workspace data, marks the workspace as modified and rebuilds its child nodes.
 */
namespace Autodesk.AutoCAD.Customization
{
    using System;
    using System.Collections;
    using System.Collections.ObjectModel;
    using System.Windows.Forms;
    using System.Drawing;

    using Autodesk.AutoCAD.Windows;

    /// <summary>
    /// Ribbon Panel Source tree node 
    /// </summary>
    internal class CUIRibbonPanelSourceReferenceNode : CUIRibbonItemTreeNode
    {
        /// <summary>
        /// Drop rules: source panels and other panel references may be dropped onto this node only
        /// as siblings, never as children.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
        {
            new DropPlayloadType(typeof(CUIRibbonPanelSourceNode), AllowedDropType.Sibling),
            new DropPlayloadType(typeof(CUIRibbonPanelSourceReferenceNode), AllowedDropType.Sibling)
        };

        /// <summary>
        /// The panel reference becomes the Tag, and the label is computed at once from the panel it
        /// points to.
        /// </summary>
        public CUIRibbonPanelSourceReferenceNode(RibbonPanelSourceReference panelRef, CustomizationSection cuiFile)
            : base(cuiFile, panelRef, NodeTypes.RibbonPanel, TreeNodeImageIndex.RibbonPanel, null, false)
        {
            UpdateLabel();
        }

        /// <summary>
        /// Null when the Tag is not a RibbonPanelSourceReference; UpdateLabel then leaves the text
        /// unchanged.
        /// </summary>
        internal RibbonPanelSourceReference PanelSourceReference { get { return Tag as RibbonPanelSourceReference; } }


        internal override void UpdateLabel()
        {
            if (PanelSourceReference == null)
                return;

            // First looks in this node's own menu group, by the reference's PanelId.
            RibbonPanelSource panelSource = CUIFile.MenuGroup.RibbonRoot.FindPanel(PanelSourceReference.PanelId);

            if (panelSource == null)
            {
                // Fallback: asks each loaded section in turn and stops at the first one that
                // yields a panel.
                Collection<CustomizationSection> cuis = MainForm.GetCustomizationSections();
                foreach (CustomizationSection cui in cuis)
                {
                    panelSource = RibbonRoot.FindPanelSource(cuis, cui.MenuGroupName, PanelSourceReference.PanelId);
                    if (panelSource != null)
                        break;
                }
            }

            // If no section resolves the panel, the previous Text stays. Otherwise Name wins over
            // Text, and newlines become spaces so the label fits on one tree line.
            if (panelSource != null)
                this.Text = Util.ReplaceNewLineWithSpace(!string.IsNullOrEmpty(panelSource.Name) ?
                    panelSource.Name : panelSource.Text);
        }
       
        /// <summary>
        /// Only a drop onto a node of exactly this type is passed to the parent for reordering; any
        /// other target returns null.
        /// </summary>
        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            if (insertionNode.GetType() == this.GetType())
                return parentHandleReordering(nodes, insertionNode, insertAfter);

            return null;
        }

        /// <summary>
        /// Menu is a separator, a new-tab entry, then rename/delete where only the remove handler
        /// is supplied.
        /// </summary>
        protected override void addContextMenuItems(ContextMenu cm)
        {
            //Add new Source Tab
            addMenuItemSeparator(cm);
            addEditMenuItem(cm, "CM_NewTab", new EventHandler(cm_NewTab_Click));

            //Add common Rename/Delete items
            addContextMenuRenameDelete(cm, null, new EventHandler(cm_Remove_Click), true);
        }
        void cm_NewTab_Click(object sender, EventArgs e)
        {
            // Expects the grandparent to be the root tabs node; under any other grandparent no
            // tab is created.
            CUIRootRibbonTabsNode tabSrcsNode = this.Parent.Parent as CUIRootRibbonTabsNode;

            if (tabSrcsNode != null)
                tabSrcsNode.CreateNewRibbonTab();
        }

        /// <summary>
        /// Delegates to the tree, which removes the current selection; per-node data removal
        /// happens in OnDeleteElement.
        /// </summary>
        protected override void cm_Remove_Click(object sender, EventArgs e)
        {
            MSTreeView.RemoveSelectedNodes(true, false);
        }

        /// <summary>
        /// Removes the reference from the parent tab source's Items. Under any other parent, such
        /// as a CUIWSRibbonTabNode mirroring a tab's panels, it returns false and no data is
        /// touched.
        /// </summary>
        protected override bool OnDeleteElement()
        {
            CUIRibbonTabSourceNode sourceNode = this.Parent as CUIRibbonTabSourceNode;

            if (sourceNode == null)
                return false;

            sourceNode.TabSource.Items.Remove(this.PanelSourceReference);
            return true;
        }
    }

    /// <summary>
    /// Ribbon Panel Source tree node 
    /// </summary>
    internal class CUIWSRibbonPanelNode : CUIRibbonItemTreeNode
    {
        /// <summary>
        /// Workspace panel nodes accept only other workspace panel nodes, and only as siblings.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
        {
            new DropPlayloadType(typeof(CUIWSRibbonPanelNode), AllowedDropType.Sibling)
        };

        /// <summary>
        /// Resolved panel name given by the creating workspace tab node; null when the panel could
        /// not be found.
        /// </summary>
        private string msPanelName;

        public CUIWSRibbonPanelNode(WSRibbonPanelSourceReference wsPanelSourceRef, CustomizationSection cuiFile, string sPanelName) :
            base(cuiFile, wsPanelSourceRef, NodeTypes.RibbonPanel, TreeNodeImageIndex.RibbonPanel, null, false)
        {
            // Must be stored before UpdateLabel, which builds the label from it.
            msPanelName = sPanelName;
            UpdateLabel();
        }

        internal WSRibbonPanelSourceReference WorkspacePanelSourceReference { get { return Tag as WSRibbonPanelSourceReference; } }

        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            if (insertionNode.GetType() == this.GetType())
                return parentHandleReordering(nodes, insertionNode, insertAfter);

            return null;
        }

        /// <summary>
        /// Label is the stored panel name, or a resource text for an unresolved node when that name
        /// is null or empty.
        /// </summary>
        internal override void UpdateLabel()
        {
            string sLabel = Util.ReplaceNewLineWithSpace(msPanelName);
            if (string.IsNullOrEmpty(sLabel))
                sLabel = LocalAPIResources.GetString("WS_TREE_Unresolved_Node_1");

            // A menu-group suffix is added only when PanelId carries a group that differs,
            // ignoring case, from this reference's own section group. For example, a PanelId
            // naming group B inside a section of group A shows as the name formatted with B.
            string sMenuGroup = RibbonUtil.ExtractMenuGroupName(WorkspacePanelSourceReference.PanelId);
            if (!string.IsNullOrEmpty(sMenuGroup))
                if (string.Compare(WorkspacePanelSourceReference.CustomizationSection.MenuGroup.Name, sMenuGroup, true) != 0)
                    sLabel = string.Format(LocalResources.GetString("TV_MenuGroup_Suffix"), sLabel, sMenuGroup);

            Text = sLabel;
        }

        /// <summary>
        /// Reports success without changing any data here.
        /// </summary>
        protected override bool OnDeleteElement()
        {
            return true;
        }

        /// <summary>
        /// A menu appears only while the tree overrides context menus, and its single entry leaves
        /// populate-workspace mode; otherwise no menu is shown.
        /// </summary>
        public override void OnShowContextMenu(Point loc)
        {
            if (MSTreeView.OverrideContextMenu)
            {
                ContextMenu cmMain = new ContextMenu();
                addMenuItem(cmMain, "CM_ExitPopulateWorkspace", new EventHandler(cm_ExitWorkspaceMode));
                cmMain.Show(TreeView, loc);
            }
        }

    }

    /// <summary>
    /// Ribbon Tab tree node 
    /// </summary>
    internal class CUIWSRibbonTabNode : CUIRibbonContainerTreeNode
    {
        /// <summary>
        /// Accepts workspace tabs and source tabs, both only as siblings.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
        {
            new DropPlayloadType(typeof(CUIWSRibbonTabNode), AllowedDropType.Sibling),
            new DropPlayloadType(typeof(CUIRibbonTabSourceNode), AllowedDropType.Sibling)
        };

        /// <summary>
        /// The tab source is resolved across all loaded sections before labeling, because
        /// UpdateLabel does nothing while TabSource is null.
        /// </summary>
        public CUIWSRibbonTabNode(WSRibbonTabSourceReference workspaceTabSourceReference,
            CustomizationSection cuiFile) : base(cuiFile, workspaceTabSourceReference,
                NodeTypes.RibbonTab, TreeNodeImageIndex.RibbonTab, null, false)
        {
            // "Fix" workspace references
            WorkspaceTabSourceReference.TabSource =
                WorkspaceTabSourceReference.FindTabSource(MainForm.GetCustomizationSections());
            UpdateLabel();
        }

        internal WSRibbonTabSourceReference WorkspaceTabSourceReference { get { return Tag as WSRibbonTabSourceReference; } }


        /// <summary>
        /// Two modes: if the workspace tab lists no panels, children mirror the source tab's panel
        /// references; otherwise there is one workspace panel node per listed panel.
        /// </summary>
        internal override void PopulateChildNodes()
        {
            if (WorkspaceTabSourceReference == null)
                return;

            Collection<CustomizationSection> cuis = MainForm.GetCustomizationSections();

            // for each panel, find the pane source
            if (WorkspaceTabSourceReference.Panels.Count == 0 && WorkspaceTabSourceReference.TabSource != null)
            {
                // These are plain panel reference nodes, so deleting one from here returns false
                // in its OnDeleteElement.
                foreach (RibbonPanelSourceReference panelSourceRef in WorkspaceTabSourceReference.TabSource.Items)
                {
                    //Create panel source reference nodes
                    CUIRibbonPanelSourceReferenceNode panelSourceRefNode = new CUIRibbonPanelSourceReferenceNode(panelSourceRef, mCUIFile);
                    Nodes.Add(panelSourceRefNode);
                }
            }
            else
            {
                foreach (WSRibbonPanelSourceReference wsPanelRef in WorkspaceTabSourceReference.Panels)
                {
                    // Group named inside PanelId; when it has none, the tab source's own group is
                    // used instead.
                    string sMenuGroup = RibbonUtil.ExtractMenuGroupName(wsPanelRef.PanelId);
                    if (string.IsNullOrEmpty(sMenuGroup) && WorkspaceTabSourceReference.TabSource != null)
                        sMenuGroup = WorkspaceTabSourceReference.TabSource.MenuGroup.Name;

                    RibbonPanelSource panelSource = null;
                    if (wsPanelRef != null)
                    {
                        if (!string.IsNullOrEmpty(sMenuGroup))
                        {
                            // First search for panels within the same referred menugroup, this would
                            // be much faster in cases of big menugroup, big workspaces, many panels in tabs
                            foreach (CustomizationSection cui in cuis)
                                if (string.Compare(cui.MenuGroupName, sMenuGroup) == 0)
                                {
                                    // The group name match here is case-sensitive, and the search
                                    // ends at the first section of that name even if the panel is
                                    // not found there; the null check below then searches every
                                    // section.
                                    panelSource = cui.MenuGroup.RibbonRoot.FindPanel(RibbonUtil.ExtractId(wsPanelRef.PanelId));
                                    break;
                                }
                        }

                        // Look in all menugroups if referred one was not found, this can happen when
                        // Source tab and WorkspaceTab are from authored but WorkspacePanel references panels 
                        // from inner load cui
                        if (panelSource == null)
                            panelSource = wsPanelRef.FindPanelSource(cuis);
                    }

                    // Stays null when nothing resolves, and the panel node then shows the
                    // unresolved-node text.
                    string sPanelSourceName = null;
                    //Don't warn if wsPanelRef == null in case the source is empty because
                    //the tab could be selector.
                    if (panelSource != null)
                        sPanelSourceName = !string.IsNullOrEmpty(panelSource.Name) ? panelSource.Name : panelSource.Text;

                    // The node is still created with a null name, so every listed panel gets a
                    // node.
                    CUIWSRibbonPanelNode panelRefNode = new CUIWSRibbonPanelNode(wsPanelRef, mCUIFile, sPanelSourceName);
                    Nodes.Add(panelRefNode);
                }
            }
        }

        /// <summary>
        /// Needs a resolved TabSource; otherwise the existing label stays.
        /// </summary>
        internal override void UpdateLabel()
        {
            if (WorkspaceTabSourceReference == null)
                return;
            
            RibbonTabSource tabSource = WorkspaceTabSourceReference.TabSource;
            if (tabSource == null)
                return;

            string sLabel = !string.IsNullOrEmpty(tabSource.Name) ?
                tabSource.Name : tabSource.Text;

            sLabel = Util.ReplaceNewLineWithSpace(sLabel);

            // Same suffix rule as the panel node, but the group comes from the reference's
            // MenuGroup rather than from an id.
            string sMenuGroup = WorkspaceTabSourceReference.MenuGroup;
            if (!string.IsNullOrEmpty(sMenuGroup))
                if (string.Compare(WorkspaceTabSourceReference.CustomizationSection.MenuGroup.Name, sMenuGroup, true) != 0)
                    sLabel = string.Format(LocalResources.GetString("TV_MenuGroup_Suffix"), sLabel, sMenuGroup);

            Text = sLabel;
        }

        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, 
            ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            // Cloning onto a workspace tab is left entirely to the parent.
            return parentHandleCloning(sourceNode, nodeOver, noMode, ref mAction, ref cAction);
        }

        private bool HasPanel(string sId)
        {
            foreach (CUIWSRibbonPanelNode node in Nodes)
            {
                if (string.CompareOrdinal(node.WorkspacePanelSourceReference.PanelId, sId) == 0)
                    return true;
            }

            return false;
        }
        
        /// <summary>
        /// A same-type target reorders the tabs through the parent. Any other target reorders this
        /// tab's Panels list.
        /// </summary>
        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            if (insertionNode.GetType() == this.GetType())
                return (parentHandleReordering(nodes, insertionNode, insertAfter));

            if (WorkspaceTabSourceReference == null)
                return null;

            // Data is reordered first, then the workspace is flagged and the children rebuilt, so
            // node order always follows the Panels list.
            ReOrderingNodes(WorkspaceTabSourceReference.Panels, nodes, insertionNode, insertAfter);

            FireWorkspaceModifiedEvent();
            rePopulateChildNodes();
            return Nodes;
        }

        /// <summary>
        /// In override mode only the exit entry is offered; otherwise the single entry is Remove.
        /// </summary>
        public override void OnShowContextMenu(Point loc)
        {
            if (MSTreeView.OverrideContextMenu)
            {
                ContextMenu cmMain = new ContextMenu();
                addMenuItem(cmMain, "CM_ExitPopulateWorkspace", new EventHandler(cm_ExitWorkspaceMode));
                cmMain.Show(TreeView, loc);
            }
            else
            {
                    ContextMenu cmMain = new ContextMenu();
                    addEditMenuItem(cmMain, "CM_Remove", new EventHandler(this.cm_Remove_Click));
                    cmMain.Show(TreeView, loc);
            }
        }

        protected override void cm_Remove_Click(object sender, EventArgs e)
        {
            MSTreeView.RemoveSelectedNodes(true, false);
        }

        /// <summary>
        /// Removal goes through the parent workspace ribbon node. True is returned even without
        /// such a parent, in which case no data changes.
        /// </summary>
        protected override bool OnDeleteElement()
        {
            CUIWSRibbonNode wsRibbonNode = this.Parent as CUIWSRibbonNode;
            if (wsRibbonNode == null)
                return true;

            wsRibbonNode.RemoveTab(this);
            FireWorkspaceModifiedEvent();
            return true;
        }
        
        /// <summary>
        /// Does nothing without a workspace ribbon parent. Otherwise it fires the workspace's
        /// modified event when a workspace exists, and always flags this section's workspaces as
        /// modified.
        /// </summary>
        void FireWorkspaceModifiedEvent()
        {
            CUIWSRibbonNode wsRibbonNode = this.Parent as CUIWSRibbonNode;
            if (wsRibbonNode == null)
                return;

            Workspace ws = wsRibbonNode.Workspace;
            if (ws != null)
                ws.FireModifiedEvent();

            this.CUIFile.SetWorkspacesAreModified();
        }
    }
}
