/*
 * Shows a panel flyout as a tree node whose children are the buttons and separators of the tool
 * panel that the flyout refers to by alias. The node's Tag holds the ToolbarFlyout, and the
 * ToolPanel property resolves the referenced panel from the menu group on each call. Edits made
 * through the tree (drops, clones, reordering and renames) are written to that panel's items, and
 * the child nodes are then rebuilt from it. When an action concerns the row the flyout sits in,
 * the node hands it to its parent row node.
 */
using System;

using System.Collections.Generic;


using System.Windows.Forms;

using System.Collections;





namespace Autodesk.AutoCAD.Customization
{
	internal class CUIPanelFlyoutNode : CUIContainerTreeNode
	{
		public CUIPanelFlyoutNode(ToolbarFlyout flyout, CustomizationSection cuiFile)
			: base(cuiFile, flyout, NodeTypes.PanelFlyout, TreeNodeImageIndex.TabletMenus, flyout.FlyoutName, false)
		{

		}

		private void ToolPanel_Modified(object sender, EventArgs e)
		{
			rePopulateChildNodes();
		}

		internal ToolPanel ToolPanel
		{
			get
			{
				ToolbarFlyout tFlyout = Tag as ToolbarFlyout;
				// This returns null when no tool panel has the referenced alias, so callers check
				// the result before use.
				return mCUIFile.MenuGroup.ToolPanels.FindToolPanelWithAlias(tFlyout.ToolbarReference) as ToolPanel;
			}
		}

		protected override void addContextMenuItems(ContextMenu cm)
		{
			addEditMenuItem(cm, "CM_NewPanel", new EventHandler(cm_NewPanel_Click));
			addEditMenuItem(cm, "CM_NewRow", new EventHandler(insertNewRow));
			addEditMenuItem(cm, "CM_NewFlyout", new EventHandler(insertNewFlyout));
			addEditMenuItem(cm, "CM_AddSeparator", new EventHandler(appendPanelItemSeparator));
			addContextMenuRenameDelete(cm, new EventHandler(cm_Rename_Click), new EventHandler(cm_Remove_Click), false);
			addContextMenuDuplicateCopyPaste(cm);
		}

		private void appendPanelItemSeparator(object sender, EventArgs e)
		{
			addPanelItemSeparator(this, null);
		}

		/// <summary>
		/// New rows belong to the row that holds this flyout, so the command is forwarded to the
		/// parent row node.
		/// </summary>
		private void insertNewRow(object sender, EventArgs e)
		{
			CUIPanelRowNode rowNode = this.CUIParent as CUIPanelRowNode;
			rowNode.insertNewRow(sender, e);
		}

		private void insertNewFlyout(object sender, EventArgs e)
		{
			// The new flyout goes into the parent row next to this node, not inside this flyout.
			CUIPanelFlyoutNode flyoutNode = addPanelFlyout(this.CUIParent, this);
			if (flyoutNode != null)
			{
				flyoutNode.EnsureVisible();
				startLabelEdit(flyoutNode);
			}
		}

		protected override bool OnDeleteElement()
		{

			ToolPanel toolPanel = Parent.Tag as ToolPanel;
			ToolbarFlyout tbFlyout = Tag as ToolbarFlyout;

			if (toolPanel.ToolbarItems.Contains(tbFlyout))
			{
				toolPanel.ToolbarItems.Remove(tbFlyout);
				return true;
			}
			return false;
		}

		protected override void setNewName(string name)
		{
			// The flyout name and the name of its referenced panel are kept in step, so a rename
			// changes both when the panel is found.
			ToolbarFlyout tFlyout = Tag as ToolbarFlyout;
			tFlyout.FlyoutName = name;
			if (ToolPanel != null)
			{
				ToolPanel.Name = name;
			}
		}

		internal override void UpdateLabel()
		{

			Text = Util.ReplaceNewLineWithSpace(((ToolbarFlyout)Tag).FlyoutName);
		}

		internal override void OnCommandListDragOver(CommandList cmdList, ref DragDropEffects effect)
		{
			// Any entry that is not a menu macro rejects the whole drag. An empty or null list
			// leaves the incoming effect unchanged.
			if (cmdList != null && cmdList.Count > 0)
			{
				foreach (CommandListEntry cle in cmdList)
				{
					if (cle.isMenuMacro == false)
					{
						effect = DragDropEffects.None;
						return;
					}
				}
			}
		}

		internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode,MultiSelectTreeview.NodeOverMode noMode,MacroCloneAction macroAction)
		{
			// When the drop lands above a flyout that is first among its siblings, the parent
			// handles it in Bottom mode instead of this flyout.
			if (this.Index == 0 && noMode == MultiSelectTreeview.NodeOverMode.Top)
			{
				return parentHandleCommandListDrop(cle, insertionNode, MultiSelectTreeview.NodeOverMode.Bottom,macroAction);
			}
			return commandListDrop(mCUIFile, this.ToolPanel, this, cle, insertionNode, noMode, macroAction);
		}

		internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
		{
			// Insertion points outside this flyout's own children are reorders at the row level
			// and go to the parent.
			if (this.Nodes.Contains(insertionNode) == false)
			{
				return parentHandleReordering(nodes, insertionNode, insertAfter);
			}

			// Without a resolvable panel, there is nothing to reorder, and the current nodes come
			// back unchanged.
			if (ToolPanel == null)
				return Nodes;
			return reOrderingNodes(ToolPanel.ToolbarItems, nodes, insertionNode, insertAfter);
		}

		internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction,
			ref ContainerCloneAction cAction)
		{
			CUIPanelItemNode panelItemNode = sourceNode as CUIPanelItemNode;
			CUIPanelItemSeparatorNode separatorNode = sourceNode as CUIPanelItemSeparatorNode;

			// find the TBI to insert
			ToolbarItemBase tbiToInsert = getInsertionNodeTag(nodeOver, noMode != MultiSelectTreeview.NodeOverMode.Top) as ToolbarItemBase;

			CustomizationSection cui = sourceNode.CUIFile;
			CustomizationElement tExit = null;

			if (panelItemNode != null || separatorNode != null)
			{
				ToolbarButton tb = panelItemNode.Tag as ToolbarButton;
				if (tb != null && ToolPanel != null)
				{
					tExit = ToolPanel.ToolbarItems.Clone(tb, tbiToInsert);
				}
			}
			return tExit;
		}

		/// <summary>
		/// Only ToolbarButton items become child nodes. Buttons marked IsSeparator get the
		/// separator node type, and any other item kind is skipped.
		/// </summary>
		internal override void PopulateChildNodes()
		{
			ToolPanel toolPanel = ToolPanel;
			if (toolPanel == null)
				return;
			foreach (ToolbarItemBase tbi in toolPanel.ToolbarItems)
			{
				ToolbarButton b = tbi as ToolbarButton;

				if (b != null)
				{
					CUIPanelItemNode tn;
					if (b.IsSeparator)
					{
						tn = new CUIPanelItemSeparatorNode(b, mCUIFile);
					}
					else
					{
						tn = new CUIPanelItemNode(b, mCUIFile);
					}
					Nodes.Add(tn);
				}
			}
		}

		private TreeNode commandListDrop(CustomizationSection cui, ToolPanel tp, CUITreeNode flyoutNode, CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
		{
			if (tp == null)
				return null;
			// If there is no tag and no insertion node, the new item is placed relative to the
			// first child.
			object tag = getInsertionNodeTag(insertionNode, noMode != MultiSelectTreeview.NodeOverMode.Top);
			if (tag == null && insertionNode == null)
			{
				tag = getFirstNodeTag(flyoutNode);
			}

			MultiSelectTreeview tv = flyoutNode.TreeView as MultiSelectTreeview;

			// only menu macro is allowed.
			if (cle.Source == CommandList.kControl)
			{
				return null;
			}

			// The macro is cloned before use, and the clone's ElementID is what the new button
			// refers to.
			MenuMacro newMacro = cloneMenuMacro(cui, cle.MenuMacro);
			if (newMacro == null)
				return null;

			int idx = tp.ToolbarItems.IndexOf(tag as ToolbarItemBase);
			ToolbarButton tb = new ToolbarButton(newMacro.ElementID, null, tp, idx);

			// The children are rebuilt from the panel rather than inserted by hand, and the new
			// node is then found by its tag.
			flyoutNode.rePopulateChildNodes();
			return tv.FindTreeNodeTag(tb, flyoutNode.Nodes);
		}

		internal CUIPanelRowNode ParentRowNode
		{
			get
			{
				// Walks up the CUIParent chain and returns the nearest row ancestor, or null if
				// there is none.
				CUITreeNode node = this.CUIParent;
				while (node != null)
				{
					if (node is CUIPanelRowNode)
						return (CUIPanelRowNode)node;

					node = node.CUIParent;
				}
				return null;
			}
		}

		internal CUIPanelNode ParentPanelNode
		{
			get
			{
				// Walks up the CUIParent chain and returns the nearest panel ancestor, or null if
				// there is none.
				CUITreeNode node = this.CUIParent;
				while (node != null)
				{
					if (node is CUIPanelNode)
						return (CUIPanelNode)node;

					node = node.CUIParent;
				}
				return null;
			}
		}
	}

}
