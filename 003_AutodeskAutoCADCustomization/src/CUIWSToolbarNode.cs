using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.AutoCAD.Customization.Properties;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Tree node for a toolbar placed in a workspace; its Tag is a WorkspaceToolbar that refers to
	/// a toolbar by id and menu group.
	/// </summary>
	internal class CUIWSToolbarNode : CUIItemTreeNode
	{
		/// <summary>
		/// Only workspace toolbars and plain toolbars may be dropped here, and only as siblings,
		/// never as children.
		/// </summary>
		public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
		{
			new DropPlayloadType(typeof(CUIWSToolbarNode), AllowedDropType.Sibling),
			new DropPlayloadType(typeof(CUIToolbarNode), AllowedDropType.Sibling)
		};

		internal WorkspaceToolbar WorkspaceToolbar { get { return Tag as WorkspaceToolbar; } }

		public CUIWSToolbarNode(WorkspaceToolbar wsToolbar, CustomizationSection cuiFile) : 
			base(cuiFile, wsToolbar, NodeTypes.ToolBar, TreeNodeImageIndex.ToolBarOrFlyout, null, false)
		{
			UpdateLabel();
		}

		internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
		{
			return parentHandleReordering(nodes, insertionNode, insertAfter);
		}

		internal override System.Object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver,
			MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
		{
			CUIToolbarNode clonedTb = sourceNode as CUIToolbarNode;
			CUIWSToolbarNode clonedCUIWSTb = sourceNode as CUIWSToolbarNode;

			// The grandparent's Tag is read as a Workspace, since the owning workspace sits two
			// levels up from this node.
			Workspace ws = Parent.Parent.Tag as Workspace;
			Toolbar tb;

			// A workspace toolbar source is resolved through its ToolbarId in the source file; if
			// that toolbar is gone, the code falls through and returns null.
			if (clonedCUIWSTb != null)
			{
				WorkspaceToolbar wsToolbar = clonedCUIWSTb.Tag as WorkspaceToolbar;
				tb = sourceNode.CUIFile.getToolbar(wsToolbar.ToolbarId);
				if (tb != null)
					return mCUIFile.CreateWSToolbar(ws, tb, sourceNode.CUIFile);
			}

			// A plain toolbar source carries the Toolbar itself in its Tag.
			if (clonedTb != null)
			{
				tb = sourceNode.Tag as Toolbar;
				if (tb != null)
					return mCUIFile.CreateWSToolbar(ws, tb, sourceNode.CUIFile);
			}

			return null;
		}

		internal override void UpdateLabel()
		{
			if (WorkspaceToolbar == null)
				return;

			// The label comes from the file that owns the menu group, which may differ from this
			// node's file; if that file is not loaded, the label is left unchanged.
			CustomizationSection cs = cuiFileFromGroup(WorkspaceToolbar.MenuGroup);
			if (cs == null)
				return;

			Toolbar tb = cs.getToolbar(this.WorkspaceToolbar.ToolbarId);
			if (tb != null)
				base.Text = Util.ReplaceNewLineWithSpace(tb.Name.Replace("&", ""));

			// A toolbar from another menu group gets that group's name appended through a
			// localized format string, so same-named toolbars from different files can be told
			// apart.
			string mg = this.WorkspaceToolbar.MenuGroup;
			if (!string.IsNullOrEmpty(mg) && 
				((string.Compare(this.WorkspaceToolbar.CustomizationSection.MenuGroup.Name, mg, true) != 0)))
				Text = string.Format(LocalResources.GetString("TV_MenuGroup_Suffix"), Text, mg);

			// The owning Workspace is two levels up, on the grandparent, not the direct parent.
			if (Parent != null)
			{
				Workspace ws = Parent.Parent.Tag as Workspace;
				if (ws != null)
					ws.FireModifiedEvent();
			}
		}


		public override void OnShowContextMenu(Point loc)
		{
			// While the tree is in workspace-populating mode, the only menu entry offered is the
			// one that exits that mode.
			if (MSTreeView.OverrideContextMenu)
			{
				ContextMenu cm = new ContextMenu();
				base.addMenuItem(cm, "CM_ExitPopulateWorkspace", new System.EventHandler(this.cm_ExitWorkspaceMode));
				cm.Show(TreeView, loc);
				return;
			}

			ContextMenu cm2 = new ContextMenu();
			base.addEditMenuItem(cm2, "CM_Remove", new System.EventHandler(removeFromWS));
			cm2.Show(TreeView, loc);
		}

		/// <summary>
		/// The toolbar is hidden by setting Display to 0, and the workspace revision is updated
		/// before the node is detached, because after Remove the Parent link is lost.
		/// </summary>
		private void removeFromWS(object sender, EventArgs e)
		{
			this.WorkspaceToolbar.Display = 0;
			Workspace ws = Parent.Parent.Tag as Workspace;
			if (ws != null)
				ws.UpdateRevision();
			Parent.Nodes.Remove(this);
		}
	}
}
