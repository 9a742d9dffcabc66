/*
 * Represents one workspace in the customization tree, with the Workspace object as its tag. Its
 * label combines the workspace name with suffixes for default and current status, and is rebuilt
 * whenever the workspace raises Modified. Filling the node adds five containers in a fixed order:
 * quick access toolbar, toolbars, menus, dockable windows and ribbon. Drops are routed to
 * whichever container matches the source node's type. Inside a WorkspaceTreeView the context menu
 * appears only in populate-workspace mode, and rename and delete are refused there.
 */
using System;
using System.Text;
using System.Collections.Generic;
using System.Windows.Forms;
using AcQuery;
using System.Collections;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Windows;

namespace Autodesk.AutoCAD.Customization
{
    public class CUIWorkspaceNode : CUIContainerTreeNode
    {
        public CUIWorkspaceNode(Workspace workspace, CustomizationSection cuiFile)
            : base(cuiFile, workspace, NodeTypes.Workspace, TreeNodeImageIndex.Workspace, null, false)
        {
            UpdateLabel();
            // The label follows every later change to the workspace, such as a rename or reorder
            // that fires the Modified event, until the node is found outside any tree view.
            Workspace.Modified += new EventHandler(Workspace_Modified);
        }

        /// <summary>
        /// Builds the label from scratch on each call: first the name, then the default suffix when
        /// the tag has DefaultWorkspace set, then the active suffix when MainForm.WSCURRENT is this
        /// very tag object. A workspace that is both default and active gets both suffixes, in that
        /// order.
        /// </summary>
        internal override void UpdateLabel()
        {
            Text = Workspace.Name;
            Workspace wsTag = Tag as Workspace;
            if (wsTag != null  && wsTag.DefaultWorkspace)
            {
                Text += LocalResources.GetString("TV_DefaultWorkspaceSuffix");
            }
            if (MainForm.WSCURRENT != null && MainForm.WSCURRENT == Tag)
            {
               Text += LocalResources.GetString("TV_ActiveWorkspaceSuffix");
            }        
        }

        internal void resetActiveLabel()
        {
            UpdateLabel();
        }

        internal void updateActiveLabel()
        {
            // Only acts for a node of the enterprise file. It finds the same-named workspace in
            // the main CUI document and refreshes that node's label, leaving this node's own label
            // unchanged.
            if (mCUIFile == Document.EnterpriseCUIFile)
            {
                Workspace wsOther = null;
                if (Document.MainCuiDoc != null)
                    wsOther = Document.MainCuiDoc.CUIFile.getWorkspace(Workspace.Name);
                if (wsOther != null)
                {
                    CUITreeNode nodeOther = MSTreeView.FindTreeNodeTag(wsOther) as CUITreeNode;
                    if (nodeOther != null)
                    {
                        nodeOther.UpdateLabel();
                    }
                }
            }

        }

        public Workspace Workspace { get { return Tag as Workspace; } }

        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            CUITreeNode node = null;            
            // Child containers are found by their localized label text. Source types not listed,
            // or a container that cannot be found, make the method return null.
            if (sourceNode is CUIMenuNode || sourceNode is CUIWSMenuNode)
            {
                node = MSTreeView.FindTreeNode(LocalResources.GetString("TV_Menus"), Nodes) as CUITreeNode;
            }
            else if (sourceNode is CUIToolbarNode || sourceNode is CUIWSToolbarNode)
            {
                node = MSTreeView.FindTreeNode(LocalResources.GetString("TV_Toolbars"), Nodes) as CUITreeNode;
            }
            else if (sourceNode is CUIQATToolbarNode || sourceNode is CUIWSQuickAccessToolbarNode)
            {
                node = MSTreeView.FindTreeNode(LocalResources.GetString("TV_QuickAccessToolbars"), Nodes) as CUITreeNode;
            }
            else if (sourceNode is CUIRibbonTabSourceNode || sourceNode is CUIWSRibbonTabNode)
            {
                node = MSTreeView.FindTreeNode(LocalResources.GetString("TV_RibbonTabs"), Nodes) as CUITreeNode;
            }
            if (node != null)
                return node.OnCloneNode(sourceNode, nodeOver, noMode, ref mAction, ref cAction);
            return null;
        }

        internal override TreeNodeCollection OnReorderingNodes(System.Collections.ArrayList nodes, System.Windows.Forms.TreeNode insertionNode, bool insertAfter)
        {
            return parentHandleReordering(nodes, insertionNode, insertAfter);
        }

        internal override void PopulateChildNodes()
        {
            Workspace ws = Workspace;

            // Each container is added to Nodes before it fills itself, so its Parent chain up to
            // this workspace is already in place. CUIDockableWindowTreeNode.UpdateLabel, for
            // example, reaches the workspace through Parent.Parent.Tag.
            CUIWSQuickAccessToolbarNode qtNode = new CUIWSQuickAccessToolbarNode(ws.WorkspaceQuickAccessToolbar, mCUIFile);
            Nodes.Add(qtNode);
            qtNode.PopulateChildNodes();


            CUIWSToolbarsNode toolbarNode = new CUIWSToolbarsNode(ws.WorkspaceToolbars, mCUIFile);
            Nodes.Add(toolbarNode);
            toolbarNode.PopulateChildNodes();


            CUIWSMenusNode menuNode = new CUIWSMenusNode(ws.WorkspacePopMenus, mCUIFile);
            Nodes.Add(menuNode);
            menuNode.PopulateChildNodes();

            CUIWSDockableWindowsNode dwNode = new CUIWSDockableWindowsNode(ws.DockableWindows, mCUIFile);
            Nodes.Add(dwNode);
            dwNode.PopulateChildNodes();


            CUIWSRibbonNode ribbonNode = new CUIWSRibbonNode(ws.WorkspaceRibbonRoot, mCUIFile);
            Nodes.Add(ribbonNode);
            ribbonNode.PopulateChildNodes();

        }

        protected override bool OnDeleteElement()
        {
            WorkspaceCollection wc = Parent.Tag as WorkspaceCollection;
            Workspace ws = Tag as Workspace;
            WorkspaceToolbarCollection wtc = ws.WorkspaceToolbars;
            // Deletion is refused when the workspace has no toolbar collection.
            if (wtc == null)
                return false;
            foreach (WorkspaceToolbar wt in wtc)
            {
                CUIWSToolbarNode wsToolbarNode = new CUIWSToolbarNode(wt, mCUIFile);

                string prefix = "ID_QAT";
                // This is an ordinal, case-sensitive prefix match on the first six characters. For
                // example, "ID_QAT_1" matches, while "ID_Qat" and "XID_QAT" do not.
                if (0 == string.CompareOrdinal(wt.ToolbarId, 0, prefix, 0, prefix.Length))
                {
                    // this happens for old qat
                    CustomizationSection cui = cuiFileFromGroup(wt.MenuGroup);
                    Toolbar tb = cui.getToolbar(wt.ToolbarId);
                    CUIToolbarsNode toolbarsNode = (CUIToolbarsNode)MSTreeView.FindTreeNodeTag(CUIFile.MenuGroup.Toolbars);
                    ToolbarCollection tc = toolbarsNode.Tag as ToolbarCollection;
                    // The matching toolbar is removed from this file's toolbar collection only if
                    // that collection contains it.
                    if (tc != null && tc.Contains(tb))
                        tc.Remove(tb);
                }
            }
            wc.Remove(Tag as Workspace);
            // The configuration is deleted by name after the workspace leaves the collection. This
            // works because the tag still holds the workspace, so Workspace.Name stays readable.
            mCUIFile.deleteWorkspaceConfig(Workspace.Name);

            return true;
        }

        internal override bool IsDeleteable()
        {
            // Any WorkspaceTreeView blocks deletion, in or out of populate mode. The context-menu
            // test, by contrast, allows populate mode.
            WorkspaceTreeView wsView = TreeView.Parent.Parent as WorkspaceTreeView;
            if (wsView != null) // called from populate workspace mode where we do not support deleting workspaces
                return false;
            return base.IsDeleteable();
        }
        internal override bool IsRenameable()
        {
            WorkspaceTreeView wsView = TreeView.Parent.Parent as WorkspaceTreeView;
            if (wsView != null) // called from populate workspace mode where we do not support renaming workspaces
		        return false;
            return base.IsRenameable();
        }

        protected override void setNewName(string name)
        {
            Workspace w = Tag as Workspace;
            if (w != null)
            {
                // The configuration is renamed first, while Workspace.Name still returns the old
                // name it is keyed by. Then the new name is set, and FireModifiedEvent reaches
                // Workspace_Modified, which rebuilds the label with its suffixes.
                mCUIFile.renameWorkspaceConfig(Workspace.Name, name); // update workspace settings
                w.Name = name;  // Update workspace
                w.FireModifiedEvent();
            }
        }
     
        protected override bool itemExist(string name)
        {
            return CUITreeNode.workspaceExists(name, mCUIFile);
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

        /// <summary>
        /// A workspace in the enterprise file can always be made current. One in another file can
        /// be made current only when the enterprise file has no workspace of the same name; for
        /// example, "Drafting" in the main file is disabled if the enterprise file also has
        /// "Drafting".
        /// </summary>
        private bool IsSetCurrentAvailable()
        {
            bool bEnable = true;
            bool wsIsInEnterprise = Document.EnterpriseCUIFile != null && Document.EnterpriseCUIFile.getWorkspace(Workspace.Name) != null;
            if (Document.EnterpriseCUIFile != mCUIFile)
            {
                bEnable = !wsIsInEnterprise;
            }
            return bEnable;
        }

        protected override void addContextMenuItems(ContextMenu cm)
        {
            MainForm form = MainForm.mainTab;
            // Populate workspace is offered only while the main form's customisation tab is
            // selected.
            if (form != null && form.SelectedTab == MainForm.CustomisationTab)
            {
                // Populate workspace
                addEditMenuItem(cm, "CM_PopulateWorkspace", new EventHandler(cm_PopWs_Click));
            }
            addMenuItemSeparator(cm);

            addEditMenuItem(cm, "CM_NewWorkspace", new EventHandler(cm_NewWorkspace_Click));
            // Add others
            addMenuItem(cm, "CM_Set_Current", new EventHandler(cm_setCurrent_Click), IsSetCurrentAvailable());
            addMenuItem(cm, "CM_Set_DefaultWS", new EventHandler(cm_setDefaultWS_Click));
            addContextMenuRenameDelete(cm, new EventHandler(cm_Rename_Click), new EventHandler(cm_Remove_Click), false);
            addContextMenuDuplicateCopyPaste(cm);
        }


        private void cm_PopWs_Click(object sender, EventArgs e)
        {
            MainForm form = MainForm.mainTab;
            if (form != null)
                form.PopulateWorkspaceMode(this);
        }

        private void cm_setCurrent_Click(object sender, EventArgs e)
        {
            if (HostApplicationServices.Current != null)
            {
                MainForm.WSCURRENT = Workspace;
                // Labels in both files are refreshed, because the previously current workspace may
                // sit in either file and needs its active suffix removed.
                updateActiveLabels(Document.MainCuiFile);
                updateActiveLabels(Document.EnterpriseCUIFile);
            }
        }

        private void cm_setDefaultWS_Click(object sender, EventArgs e)
        {
			WorkspaceCollection wsCol = Parent.Tag as WorkspaceCollection;
            Workspace workspace = Tag as Workspace;
			if (wsCol != null && workspace != null)
			{
				wsCol.SetDefaultWorkspace(workspace.ElementID);
                // The same two-file refresh follows, because the default flag may move away from a
                // workspace in either file.
                updateActiveLabels(Document.MainCuiFile);
                updateActiveLabels(Document.EnterpriseCUIFile);
            }

        }

        private void updateActiveLabels(CustomizationSection cui)
        {
            if (cui == null)
                return;
            // Finds the node whose tag is the file's workspace collection and casts every child of
            // it to CUIWorkspaceNode.
            System.Windows.Forms.TreeNode n = MSTreeView.FindTreeNodeTag(cui.Workspaces);
            if (n != null)
            {
                foreach (CUIWorkspaceNode wsNode in n.Nodes)
                {
                    wsNode.resetActiveLabel();
                }
            }
        }

        protected virtual void cm_NewWorkspace_Click(object sender, EventArgs e)
        {
            CUIWorkspaceNode newNode = CUIWorkspacesNode.createNewWorkspace(mCUIFile);
            if (newNode == null)
                return;
            // The new node becomes a sibling of this one and its enterprise twin's label is
            // refreshed. It is then shown, selected and put into label editing.
            Parent.Nodes.Add(newNode);
            newNode.updateActiveLabel();
            newNode.EnsureVisible();
            MSTreeView.SelectedNode = newNode;

            startLabelEdit(newNode);
            
        }

        internal override void cm_Rename_Click(object sender, EventArgs e)
        {
            // The label is set to the bare name so the edit box holds no default or active suffix.
            // The Modified event fired by setNewName restores the suffixes afterwards.
            Text = Workspace.Name; // hide Default in rename mode
            startLabelEdit(this);
        }

        internal override void cm_Paste_Click(object sender, EventArgs e)
        {
            DoPaste(sender, e, true); // GetSelectedNode() will return the new wsnode for paste if wsnode is in tree
        }

        #region methods

        void Workspace_Modified(object sender, EventArgs e)
        {
            // A node that is no longer in any tree view unsubscribes itself the next time the
            // workspace raises Modified, instead of updating its label.
            if (TreeView == null && Workspace != null)
            {
                Workspace.Modified -= new EventHandler(Workspace_Modified);
                return;
            }
            UpdateLabel();
        }


        #endregion

        /// <summary>
        /// Workspace nodes may be dropped only as siblings of one another.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes =
        new DropPlayloadType[] {
            new DropPlayloadType(typeof(CUIWorkspaceNode), AllowedDropType.Sibling),
        };

    }
}
