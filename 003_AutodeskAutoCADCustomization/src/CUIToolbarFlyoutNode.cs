using System;
using System.Collections;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Tree node for a flyout inside a toolbar. Its children are the items of the toolbar the
	/// flyout points to, which is found by alias.
	/// </summary>
	internal class CUIToolbarFlyoutNode : CUIAbstractToolbarNode
	{
		internal Toolbar Toolbar 
		{ 
			get
			{
				ToolbarFlyout flyout = Tag as ToolbarFlyout;
				// A flyout can point to a toolbar in another menu group; in that case the lookup
				// goes through that group's file, and null comes back if the file is not loaded.
				if (flyout.MenuGroup == mCUIFile.MenuGroupName)
					return mCUIFile.MenuGroup.Toolbars.FindToolbarWithAlias(flyout.UnqualifiedAlias);
				else 
				{
					CustomizationSection cs = cuiFileFromGroup(flyout.MenuGroup);
					return (cs == null ? null : cs.MenuGroup.Toolbars.FindToolbarWithAlias(flyout.UnqualifiedAlias));
				}
			} 
		}

		internal CustomizationSection ToolbarCUIFile
		{
			get
			{
				ToolbarFlyout flyout = Tag as ToolbarFlyout;
				return cuiFileFromGroup(flyout.MenuGroup);
			}
		}

		public CUIToolbarFlyoutNode(ToolbarFlyout flyout, CustomizationSection cui):
			base(cui, flyout, NodeTypes.Flyout, TreeNodeImageIndex.ToolBarOrFlyout, null, false)
		{
			Text = flyout.FlyoutName;
			// The node subscribes to the target toolbar's Modified event so it rebuilds whenever
			// that toolbar changes elsewhere.
			if (this.Toolbar != null)
                this.Toolbar.Modified += new System.EventHandler(this.Toolbar_Modified);
		}

		protected override bool OnDeleteElement()
		{
			// The containing toolbar is the parent's Tag, unless the parent is itself a flyout, in
			// which case it is the toolbar that flyout points to.
			Toolbar tb = Parent.Tag as Toolbar;
			CUIToolbarFlyoutNode parentFlyout = Parent as CUIToolbarFlyoutNode;
			if (parentFlyout != null)
				tb = parentFlyout.Toolbar;

			if (tb.ToolbarItems.Contains(Tag as ToolbarFlyout))
			{
				tb.ToolbarItems.Remove(Tag as ToolbarFlyout);
				return true;
			}
			else
				return false;
		}

		protected override void setNewName(string name)
		{
			ToolbarFlyout flyout = Tag as ToolbarFlyout;
			flyout.FlyoutName = name;
		}

		internal override void UpdateLabel()
		{
			Text = Util.ReplaceNewLineWithSpace(((ToolbarFlyout)Tag).FlyoutName);
		}

		internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode,
			MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
		{
			// Dropping below the first child is handed to the parent, so the command lands next to
			// the flyout rather than inside it.
			if (Index == 0 && noMode == MultiSelectTreeview.NodeOverMode.Bottom)
				return parentHandleCommandListDrop(cle, insertionNode, MultiSelectTreeview.NodeOverMode.Bottom, macroAction);

			return CUIToolbarNode.commandListDrop(mCUIFile, Toolbar, this, cle, insertionNode, noMode, macroAction);
		}

		internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
		{
			// Children are reordered inside the target toolbar's item list; any other insertion
			// point belongs to the parent's list.
			if (Nodes.Contains(insertionNode))
				return reOrderingNodes(Toolbar.ToolbarItems, nodes, insertionNode, insertAfter);
			else
				return parentHandleReordering(nodes, insertionNode, insertAfter);
		}

		internal override System.Object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver,
			MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
		{
			return CUIToolbarNode.toolbarClone(mCUIFile, Toolbar, sourceNode, nodeOver, noMode, ref mAction, ref cAction);
		}

		internal override void PopulateChildNodes()
		{
			if (Toolbar != null)
				CUIToolbarNode.populateToolbarItems(Toolbar, ToolbarCUIFile, this, false);
		}

		protected override void addContextMenuItems(ContextMenu cm)
		{
			addEditMenuItem(cm, "CM_InsertSeparator", new System.EventHandler(appendToolbarItemSeparator));
			base.addMenuItemSeparator(cm);

			addEditMenuItem(cm, "CM_NewToolbar", new System.EventHandler(cm_NewToolbar_Click));
			addEditMenuItem(cm, "CM_NewFlyout", new System.EventHandler(appendNewFlyout));

			addContextMenuRenameDelete(cm, new System.EventHandler(cm_Rename_Click), new System.EventHandler(cm_Remove_Click), false);
			base.addContextMenuDuplicateCopyPaste(cm);
		}

		private void appendToolbarItemSeparator(object sender, EventArgs e)
		{
			addToolbarItemSeparator(this, LastNode);
		}

		private void appendNewFlyout(object sender, EventArgs e)
		{
			addToolbarFlyout(this, LastNode);
		}

		private void Toolbar_Modified(object sender, EventArgs e)
		{
			// Passing true repopulates the existing children instead of adding a first set.
			if (this.Toolbar != null)
				CUIToolbarNode.populateToolbarItems(this.Toolbar, this.ToolbarCUIFile, this, true);
		}
	}
}
