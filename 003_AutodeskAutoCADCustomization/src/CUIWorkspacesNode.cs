/*
 * Workspaces container node: it builds one child per Workspace in the tagged collection and
 * creates new workspaces under a unique numbered name. On drop, a dragged workspace is cloned into
 * this file's collection and the toolbar, menu and ribbon nodes are rebuilt; toolbar and menu
 * drops are passed to the matching child node.
 */
namespace Autodesk.AutoCAD.Customization
{
    using System;
    using System.Windows.Forms;
    using System.Collections;
    using Autodesk.AutoCAD.Runtime;
    using Autodesk.AutoCAD.Windows;
    using Autodesk.AutoCAD.Internal.Windows;
    using MSColor = System.Drawing.Color;
    using Autodesk.AutoCAD.Interop;

	//
	// WorkspacesNode — used by MainForm.mainTab, CustomizeForm.customizeTab 
	//
	internal class CUIWorkspacesNode  : CUIContainerTreeNode
	{
        #region Initialization
		public CUIWorkspacesNode(WorkspaceCollection workspaces, CustomizationSection cuiFile) : 
			base(cuiFile, workspaces, NodeTypes.Workspaces, TreeNodeImageIndex.Workspaces, "TV_Workspaces", true)
		{
		}
        #endregion
		#region Drag-and-drop
		public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[] { 
			new DropPlayloadType(typeof(CUIWorkspaceNode), AllowedDropType.Child) };

		/// <summary>
		/// Dropping on this node itself passes a null neighbour, so Clone decides the position.
		/// Dropping over a child uses that child's insertion tag, placed after it unless the drop
		/// mode is Top.
		/// </summary>
		internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
		{
			if (sourceNode is CUIWorkspaceNode)
			{
				Workspace sourceWs = sourceNode.Tag as Workspace;
				object nTag = (nodeOver != this ? CUITreeNode.getInsertionNodeTag(nodeOver, noMode != MultiSelectTreeview.NodeOverMode.Top) : null);
				object cTag = mCUIFile.Workspaces.Clone(sourceWs, nTag as Workspace, ref cAction);
					
				// refresh tree nodes after clone
				repopulateCUINode(MSTreeView.FindTreeNode(LocalResources.GetString ("TV_Toolbars")) as CUITreeNode);	// toolbars
				repopulateCUINode(MSTreeView.FindTreeNode(LocalResources.GetString ("TV_Menus")) as CUITreeNode);		// menus
				repopulateRibbonCUINode(MSTreeView.FindTreeNode (LocalResources.GetString ("TV_RibbonPanels")) as CUITreeNode); // ribbonpanels
				repopulateRibbonCUINode(MSTreeView.FindTreeNode (LocalResources.GetString ("TV_RibbonTabs")) as CUITreeNode); // ribbontabs
				
				return cTag;
			}
			CUITreeNode cuiTargetNode = null;
			// Toolbar and menu payloads are handled by the matching Toolbars or Menus child found
			// by its localized label; any other payload returns null.
			if (sourceNode is CUIWSToolbarNode || sourceNode is CUIToolbarNode)
			{
				cuiTargetNode = MSTreeView.FindTreeNode(LocalResources.GetString("TV_Toolbars"), Nodes) as CUITreeNode;
			}
			if (sourceNode is CUIWSMenuNode || sourceNode is CUIMenuNode)
			{
				cuiTargetNode = MSTreeView.FindTreeNode(LocalResources.GetString("TV_Menus"), Nodes) as CUITreeNode;
			}
			if (cuiTargetNode != null)
			{
				return cuiTargetNode.OnCloneNode(sourceNode, nodeOver, noMode, ref mAction, ref cAction);
			}
			return null;
		}

		/// <summary>
		/// A lazily loaded node is skipped, as its children are built when it is expanded.
		/// Otherwise it is repopulated and its expanded state restored.
		/// </summary>
		private void repopulateCUINode(CUITreeNode n)
		{
			if (n == null)
				return;
			bool isLazyLoaded = n.IsLazyLoaded;
			bool expanded = n.IsExpanded;
			if (!isLazyLoaded)
			{
				n.rePopulateChildNodes();
				if (expanded)
					n.Expand();
				else
					n.Collapse();
			}
		}
		/// <summary>
		/// Ribbon nodes are always rebuilt, lazy or not, and are collapsed first, then returned to
		/// their earlier expanded state.
		/// </summary>
		private void repopulateRibbonCUINode(CUITreeNode n)
		{
			if (n == null)
				return;
			bool expanded = n.IsExpanded;
			n.Collapse();
			n.rePopulateChildNodes();
			if (expanded)
				n.Expand();
			else
				n.Collapse();
		}
        internal override System.Windows.Forms.TreeNodeCollection OnReorderingNodes(System.Collections.ArrayList nodes, System.Windows.Forms.TreeNode insertionNode, bool insertAfter)
		{
			WorkspaceCollection ws = Tag as WorkspaceCollection;
			return reOrderingNodes(ws, nodes, insertionNode, insertAfter);
		}
        #endregion
        #region Display
        /// <summary>
        /// Each workspace node is added before updateActiveLabel is called on it.
        /// </summary>
        internal override void PopulateChildNodes()
		{
			WorkspaceCollection wss = Tag as WorkspaceCollection;
			foreach (Workspace ws in wss)
			{
				CUIWorkspaceNode wsNode = new CUIWorkspaceNode(ws, mCUIFile);
				Nodes.Add(wsNode);
				wsNode.updateActiveLabel();
			}
		}
		#endregion
		#region Context-Menu
		protected override void addContextMenuItems(ContextMenu cm)
		{
			addMenuItemSeparator(cm);
			addEditMenuItem(cm, "CM_NewWorkspace", new EventHandler(cm_NewWorkspace_Click));
			addContextMenuRenameDelete(cm, null, null, false);
			addContextMenuDuplicateCopyPaste(cm);
		}
		//--------------------------------
		// createNewWorkspace -- static CUI util
		//--------------------------------
		public static CUIWorkspaceNode createNewWorkspace(CustomizationSection cui)
		{
			// Tries the localized workspace name with 1, 2, … appended until workspaceExists
			// reports it free. For example, if names ending in 1 and 2 exist, 3 is used.
			int i = 1;
			string wsName;
			while (true)
			{
				wsName = LocalResources.GetString("TV_Workspace") + i;
				if (!CUITreeNode.workspaceExists(wsName, cui))
					break;
				i++;
			}
			// Any exception while creating the workspace returns null, and the caller then adds
			// nothing.
			try
			{
				Workspace cws = new Workspace(cui, wsName);
				cui.UpdateWorkspaceConfig(wsName, true, false);
				CUIWorkspaceNode ws = new CUIWorkspaceNode(cws, cui);
				return ws;
			}
			catch (System.Exception){}
			return null;
		}
		/// <summary>
		/// The new node is shown, selected and put into label editing so it can be renamed at once.
		/// </summary>
		public void cm_NewWorkspace_Click(object sender, EventArgs e)
		{
			CUIWorkspaceNode ws = createNewWorkspace(mCUIFile);
			if (ws == null)
				return;
			Nodes.Add(ws);
			ws.updateActiveLabel();
			ws.EnsureVisible();
			MSTreeView.SelectedNode = ws;
			startLabelEdit(ws);
		}
        #endregion
    }
}
