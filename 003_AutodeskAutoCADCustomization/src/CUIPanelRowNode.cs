/*
 * Shows one row of a tool panel as a tree node, where rows are stretches of the panel's item list
 * separated by buttons flagged IsRowBreak. A row is identified by its 1-based m_rowIndex and by
 * the panel held in Tag. PopulateChildNodes and CUIElements use the panel's row start and row
 * break indexes to find the row's items. The displayed number is m_rowIndex plus m_modifier, and
 * UpdateIndex shifts one or the other when the rows around it change. Drops, clones, deletes and
 * reorders edit the shared ToolbarItems collection directly, then renumber or rebuild the affected
 * nodes. The static commandListDrop is also used by flyout nodes.
 */
using System;

using System.Collections.Generic;

using System.Text;




using System.Windows.Forms;




using System.Collections;

using System.Resources;





namespace Autodesk.AutoCAD.Customization
{
	internal class CUIPanelRowNode : CUIContainerTreeNode
	{
		private int m_rowIndex;
		/// <summary>
		/// Offset added to m_rowIndex only for the label and for the number passed when inserting a
		/// new row.
		/// </summary>
		private int m_modifier;
		private bool m_isInUpper = true;

		public CUIPanelRowNode(int rowidx, int modifier, CustomizationSection cuiFile, ToolPanel tp,bool upperOrLower)
			: base(cuiFile, tp, NodeTypes.PanelRow, TreeNodeImageIndex.TabletMenus, null, false)
		{
			m_rowIndex = rowidx;
			m_modifier = modifier;
			m_isInUpper = upperOrLower;
			UpdateLabel();
		}

		private void ToolPanel_Modified(object sender, EventArgs e)
		{
			rePopulateChildNodes();
		}

		internal ToolPanel ToolPanel
		{
			get
			{
				return Tag as ToolPanel;
			}
		}

		internal override void UpdateLabel()
		{
			string format = LocalResources.GetString("TV_Row");
			// The number shown is the sum of index and offset, so row 2 with a modifier of 3 is
			// labelled with 5.
			Text = string.Format(format, m_rowIndex + m_modifier);
		}

		internal override void PopulateChildNodes()
		{
			ToolPanel tp = Tag as ToolPanel;

			if (tp == null)
				return;

			ToolbarItemCollection items = tp.ToolbarItems;

			// Skips items until the count of row breaks reaches this row. For items A, B, break,
			// C, D, break, E, row 2 skips A, B and the first break, adds C and D, and stops at the
			// second break.
			int tempRowIndex = 1;
			foreach (ToolbarItemBase tbi in items)
			{
				ToolbarButton b = tbi as ToolbarButton;

				if (tempRowIndex < m_rowIndex)
				{
					if (b != null && b.IsRowBreak == true)
					{
						tempRowIndex++;
					}
				}
				else
				{
					ToolbarControl c = tbi as ToolbarControl;
					ToolbarFlyout flyout = tbi as ToolbarFlyout;
					CUITreeNode tn = null;

					if (tn == null)
					{
						if (b != null)
						{
							if (b.IsRowBreak == true)
								break;

							if (b.IsSeparator == true)
							{
								tn = new CUIPanelItemSeparatorNode(b, mCUIFile);
							}
							else
							{
								tn = new CUIPanelItemNode(b, mCUIFile);
							}
						}
						else if (c != null)
						{
							tn = new CUIPanelControlNode(c, mCUIFile);
						}
						else if (flyout != null)
						{
							// A flyout node is added right here, and tn is cleared below so that
							// it is not added a second time.
							tn = new CUIPanelFlyoutNode(flyout, mCUIFile);
							flyout.IsCircular = false;
							Nodes.Add(tn);

							// A flyout whose referenced alias is one of its own parent's aliases
							// is marked IsCircular and gets no child nodes.
							if (flyout.Parent.Aliases.Contains(flyout.ToolbarReference) == false)
							{
								tn.PopulateChildNodes();
							}
							else
							{
								flyout.IsCircular = true;
							}
							tn = null;
						}
						else
						{
							continue;
						}
					}

					if (tn != null)
					{
						Nodes.Add(tn);
					}
				}
			}
		}

		protected override bool OnDeleteElement()
		{

			CUIPanelNode panelNode = Parent as CUIPanelNode;

			// With one row left, the row is not removed. In the upper panel, its items are cleared
			// and false is returned so the node stays. In the lower panel, the whole lower panel
			// is dropped instead.
			if (this.ToolPanel.Rows <= 1)
			{
				if (this.ToolPanel == panelNode.Panel.UpperToolPanel)
				{
					MainForm.ShowMessageBox(LocalResources.GetString("MSG_Delete_OnlyOne_PanelRow"), MessageBoxButtons.OK);

					((Toolbar)ToolPanel).ToolbarItems.Clear();
					CUIParent.rePopulateChildNodes();
					return false;
				}
				if (this.ToolPanel == panelNode.Panel.LowerToolPanel)
				{
					panelNode.Panel.LowerPanel = null;
					return true;
				}
				return false;
			}

			int rowcount = this.ToolPanel.Rows;

			int rowidx = m_rowIndex;

			ToolbarItemCollection items = ((Toolbar)ToolPanel).ToolbarItems;
			// CUIElements includes the row's closing break, so the row's items and its separator
			// are removed together.
			foreach (ToolbarItemBase item in CUIElements)
			{
				items.Remove(item);
			}
			// When the last row is deleted, the previous row's break ends up as the final item and
			// is removed too. For example, deleting row 3 of 3 leaves row 2's break at the end of
			// the list.
			if (rowidx == rowcount)
			{
				ToolbarButton tbb = items[items.Count - 1] as ToolbarButton;
				if (tbb != null && tbb.IsRowBreak == true)
				{
					items.RemoveAt(items.Count - 1);
				}
			}

			// Rows after this one are shifted down by one so that their indexes match the panel
			// again.
			panelNode.UpdateRowIndex(this, -1);

			return true;
		}

		internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
		{
			// force the commande to insert at the bottom of the row
			// if it is draging over self.
			if (nodeOver == this)
			{
				// Dropping onto the row itself counts as dropping after its last child, so the
				// command is appended to the row.
				nodeOver = LastNode;
			}
			return commandListDrop(mCUIFile, this.ToolPanel, this, cle, nodeOver, noMode, macroAction);
		}

		internal override void OnCommandListDragOver(CommandList cmdList, ref DragDropEffects effect)
		{
		}

		internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
		{
			// Dropping onto another row node reorders rows, which the parent panel handles. Any
			// other target reorders items inside this row.
			if (insertionNode.GetType() == this.GetType())
			{
				return parentHandleReordering(nodes,insertionNode,insertAfter);
			}

			return reOrderingNodes(ToolPanel.ToolbarItems,nodes,insertionNode,insertAfter);
		}

		internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
		{
			CUIPanelFlyoutNode panelFlyoutNode = sourceNode as CUIPanelFlyoutNode;
			CUIPanelItemNode panelItemNode = sourceNode as CUIPanelItemNode;
			CUIPanelControlNode panelControlNode = sourceNode as CUIPanelControlNode;
			CUIPanelRowNode rowNode = sourceNode as CUIPanelRowNode;
			CUIPanelItemSeparatorNode separatorNode = sourceNode as CUIPanelItemSeparatorNode;
			CUIToolbarNode tbNode = sourceNode as CUIToolbarNode;


			// find the TBI to insert
			ToolbarItemBase tbiToInsert;

			if (nodeOver is CUIPanelRowNode)
			{
				// dropping over a row: insert at one of its row breaks
				CUIPanelRowNode rNode = nodeOver as CUIPanelRowNode;
				// Top mode inserts before the target row, at the previous row's break. Other modes
				// insert at the target row's own break. An index past the end of the items gives a
				// null insertion point.
				int tbiIdx = noMode != MultiSelectTreeview.NodeOverMode.Top ? rNode.ToolPanel.indexOfRowBreak(rNode.RowIndex) : rNode.ToolPanel.indexOfRowBreak(rNode.RowIndex - 1);

				tbiToInsert = tbiIdx < rNode.ToolPanel.ToolbarItems.Count ? rNode.ToolPanel.ToolbarItems[tbiIdx] : null;
			}
			else
			{
				tbiToInsert = CUITreeNode.getInsertionNodeTag(nodeOver, noMode != MultiSelectTreeview.NodeOverMode.Top)as ToolbarItemBase;

				// Without an item tag at the drop point, the clone goes before this row's break,
				// which is the end of the row.
				if (tbiToInsert == null)
				{
					int tbiIdx = ToolPanel.indexOfRowBreak(this.RowIndex);
					tbiToInsert = tbiIdx < this.ToolPanel.ToolbarItems.Count ? this.ToolPanel.ToolbarItems[tbiIdx] : null;
				}
			}

			CustomizationSection cui = sourceNode.CUIFile;
			CustomizationElement tExit = null;

			if (tbNode != null)
			{
				// the source is a Toolbar, create a new Panel flyout
				CUIPanelFlyoutNode panelFlyout = addPanelFlyout(this, nodeOver);
				if (panelFlyout == null)
				{
					return null;
				}

				ToolbarFlyout tFlyout = panelFlyout.Tag as ToolbarFlyout;

				ToolPanel flyoutToolPanel = mCUIFile.MenuGroup.ToolPanels.FindToolPanelWithAlias(tFlyout.ToolbarReference);
				if (flyoutToolPanel == null)
					return null;

				foreach (ToolbarItemBase item in tbNode.Toolbar.ToolbarItems)
				{
					if (item is ToolbarButton)
					{
						flyoutToolPanel.ToolbarItems.Clone(item, null);
					}
				}
				tExit = tFlyout;
			}
			else
			{
				if (panelFlyoutNode != null)
				{
					ToolbarFlyout tFlyout = panelFlyoutNode.Tag as ToolbarFlyout;
					tExit = this.ToolPanel.ToolbarItems.Clone(tFlyout, tbiToInsert);
				}
				else if (panelControlNode != null)
				{
					tExit = this.ToolPanel.ToolbarItems.Clone(panelControlNode.Tag as ToolbarControl, tbiToInsert);
				}
				else if (panelItemNode != null || separatorNode != null)
				{
					tExit = this.ToolPanel.ToolbarItems.Clone(panelItemNode.Tag as ToolbarButton, tbiToInsert);
				}
				else if (rowNode != null)
				{
					// A copied row becomes a flyout over a new panel that holds the row's buttons
					// without its row break. The flyout points at the panel's first alias.
					ToolPanel tempToolbar = new ToolPanel(mCUIFile.MenuGroup, true);
					foreach (ToolbarItemBase item in rowNode.CUIElements)
					{
						if (item is ToolbarButton && ((ToolbarButton)item).IsRowBreak == false)
						{
							tempToolbar.ToolbarItems.Clone(item, null);
						}
					}
					int insertIdx = this.ToolPanel.ToolbarItems.IndexOf(tbiToInsert);
					tExit = new ToolbarFlyout(tempToolbar.Name, null, mCUIFile.MenuGroupName, tempToolbar.Aliases[0], this.ToolPanel, insertIdx);
				}
			}
			return tExit;
		}

		protected override void addContextMenuItems(ContextMenu cm)
		{
			addEditMenuItem(cm, "CM_NewPanel", new EventHandler(cm_NewPanel_Click));
			addEditMenuItem(cm, "CM_NewRow", new EventHandler(insertNewRow));
			addEditMenuItem(cm, "CM_NewFlyout", new EventHandler(insertNewFlyout));
			addEditMenuItem(cm, "CM_AddSeparator", new EventHandler(insertPanelItemSeparator));
			addContextMenuRenameDelete(cm, null, new EventHandler(cm_Remove_Click), false);
			addContextMenuDuplicateCopyPaste(cm);
		}

		private void insertPanelItemSeparator(object sender, EventArgs e)
		{
			addPanelItemSeparator(this, null);
		}

		internal void insertNewRow(object sender, EventArgs e)
		{
			addPanelRow(ToolPanel,Parent as CUIPanelNode,m_rowIndex + m_modifier, IsInUpperPanel,m_modifier);
		}

		private void insertNewFlyout(object sender, EventArgs e)
		{
			CUIPanelFlyoutNode flyoutNode = addPanelFlyout(this, LastNode);
			if (flyoutNode != null)
			{
				flyoutNode.EnsureVisible();
				startLabelEdit(flyoutNode);
			}
		}

		internal int RowIndex
		{
			get
			{
				return m_rowIndex;
			}
		}

		internal bool IsInUpperPanel
		{
			get
			{
				return m_isInUpper;
			}
		}

		internal void UpdateIndex(int modifier, bool isIndexChanged)
		{
			if (isIndexChanged == true)
			{
				// When isIndexChanged is true, the row's own index moves. Otherwise only the label
				// offset changes.
				m_rowIndex += modifier;
			}
			else
			{
				m_modifier += modifier;
			}
			UpdateLabel();
		}

		internal ArrayList CUIElements
		{
			get
			{
				ArrayList elements = new ArrayList();
				// The range runs from the row's first item to its break, inclusive. The check
				// against Count keeps the loop inside the list if the break index is past the end.
				int startIdx = ToolPanel.indexOfRowStart(m_rowIndex);
				int endIdx = ToolPanel.indexOfRowBreak(m_rowIndex);

				for (int i = startIdx; i <= endIdx && i < ToolPanel.ToolbarItems.Count; i++)
				{
					elements.Add(ToolPanel.ToolbarItems[i]);
				}
				return elements;
			}

		}

		internal CUIPanelNode ParentPanelNode
		{
			get
			{
				// Unlike the flyout's version, this cast assumes the direct parent is a panel
				// node.
				return (CUIPanelNode)this.CUIParent;
			}
		}

		/// <summary>
		/// Shared by row and flyout nodes. The tree node is inserted at the new item's place in the
		/// row (its tool panel index less the row's start), and the node returned is looked up by
		/// its tag.
		/// </summary>
		static internal TreeNode commandListDrop(CustomizationSection cui, ToolPanel tp, CUITreeNode parentNode, CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
		{

			object tag = getInsertionNodeTag(insertionNode, noMode != MultiSelectTreeview.NodeOverMode.Top);
			if (tag == null && insertionNode == null)
			{
				tag = getFirstNodeTag(parentNode);
			}

			CUIPanelRowNode node_row = parentNode as CUIPanelRowNode;

			// An item tag places the new item at that item's index in the panel. With no tag, the
			// item goes at this row's break.
			int idx = tag != null ? tp.ToolbarItems.IndexOf(tag as ToolbarItemBase) : tp.indexOfRowBreak(node_row.RowIndex);
			// Tree positions are counted within the row, so the row's start is subtracted. For
			// example, a row starting at panel index 3 with a target at index 5 gives tree
			// position 2. Flyout parents use the panel index unchanged.
			int nodeIdx = node_row != null ? idx - tp.indexOfRowStart(node_row.RowIndex) : idx;
			MultiSelectTreeview tv = parentNode.TreeView as MultiSelectTreeview;

			if (cle.Source == CommandList.kControl)
			{
				// Control entries carry the ControlType name in Uid, and Enum.Parse throws if the
				// name does not match.
				ControlType ct = (ControlType)Enum.Parse(typeof(ControlType), cle.Uid);
				ToolbarControl tc = new ToolbarControl(ct, tp, idx);

				TreeNode newTn = new CUIPanelControlNode(tc, cui);

				parentNode.Nodes.Insert(nodeIdx, newTn);

				return tv.FindTreeNodeTag(tc, parentNode.Nodes);
			}

			// Menu macros are cloned, and a button referring to the clone's ElementID is created
			// at idx. A failed clone adds nothing and returns null.
			MenuMacro newMacro = cloneMenuMacro(cui, cle.MenuMacro);
			if (newMacro == null)
				return null;

			ToolbarButton tb = new ToolbarButton(newMacro.ElementID, null, tp, idx);
			TreeNode newNode = new CUIPanelItemNode(tb, cui);

			parentNode.Nodes.Insert(nodeIdx, newNode);
			return tv.FindTreeNodeTag(tb, parentNode.Nodes);
		}
	}

}
