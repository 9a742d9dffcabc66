/*
 * Represents one dashboard panel in the customization tree and keeps its child nodes in step with
 * the panel's data. Children are built as row nodes for the upper tool panel, one separator node,
 * then row nodes for the lower tool panel. A row break button in a tool panel's item list starts a
 * new row node and gets no node of its own. Drag reordering, command drops and cloning edit the
 * tool panels' item lists directly, then rebuild or extend the rows. The workspace mode pair
 * temporarily detaches the row nodes.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using System.Windows.Threading;

namespace Autodesk.AutoCAD.Customization {
	internal class CUIPanelNode : CUIContainerTreeNode {
		/// <summary>
		/// Holds the child nodes detached by EnterPopulateWorkspaceMode, in their original order,
		/// until ExitPopulateWorkspaceMode puts them back.
		/// </summary>
		private System.Collections.ArrayList mHiddenItems = new System.Collections.ArrayList();

		public CUIPanelNode(Panel panel, CustomizationSection cuiFile)
			: base(cuiFile, panel, NodeTypes.Panel, TreeNodeImageIndex.ESWDashboard, panel.Name.ToString(), false) {
		}
		internal Panel Panel {
			get { return this.Tag as Panel; }
		}

		/// <summary>
		/// Hides every child node while a workspace is being populated; the workspace argument is
		/// not read. It must be followed by ExitPopulateWorkspaceMode, or the rows stay detached.
		/// </summary>
		public void EnterPopulateWorkspaceMode(Workspace ws) {
			foreach (System.Windows.Forms.TreeNode node in Nodes)
				mHiddenItems.Add(node);
			Nodes.Clear();
		}

		/// <summary>
		/// Re-adds the detached nodes in their original order and clears the list, so a later
		/// enter/exit pair starts empty. The panel's checkbox is then reset to unchecked.
		/// </summary>
		public void ExitPopulateWorkspaceMode() {
			foreach (System.Windows.Forms.TreeNode node in mHiddenItems)
				Nodes.Add(node);
			mHiddenItems.Clear();
			MSTreeView.SetCheckboxState(this, CheckState.Unchecked);
		}

		internal override void UpdateLabel() {
			// Panel names can contain line breaks, so they are turned into spaces for the
			// single-line tree label.
			this.Text = Util.ReplaceNewLineWithSpace(this.Panel.Name);
		}

		internal override void PopulateChildNodes() {
			Panel panel = this.Tag as Panel;
			if (panel != null) {
				// The number of upper rows becomes the index offset for the lower rows: with two
				// upper rows, the first lower row node gets a modifier of 2. The separator node is
				// added even when the panel has no tool panels.
				int idx  = PopulateToolPanelNodes(panel.UpperToolPanel, this, 0, true);
				createPanelSeparator();
				PopulateToolPanelNodes(panel.LowerToolPanel, this, idx, false);
			}
		}
		internal void createPanelSeparator() {
			this.Nodes.Add(new CUIPanelSeparatorNode(mCUIFile));
		}
		/// <summary>
		/// Builds row nodes for one tool panel and returns how many it made. That is 0 when tp is
		/// null, otherwise one for the first row plus one per row break. Example: items A, break, B
		/// give rows 1 and 2 and return 2. Item types other than buttons, controls and flyouts are
		/// skipped.
		/// </summary>
		internal int PopulateToolPanelNodes(ToolPanel tp, CUIPanelNode parent, int idxModifier, bool isUpperHalf) {
			int rowIndex = 0;
			if (tp != null) {
				rowIndex++;
				CUIPanelRowNode node = new CUIPanelRowNode(1, idxModifier, mCUIFile, tp, isUpperHalf);
				this.Nodes.Add(node);
				bool bCreateNewRow = false;
				foreach (ToolbarItemBase item in tp.ToolbarItems) {
					ToolbarButton tb = item as ToolbarButton;
					ToolbarControl tc = item as ToolbarControl;
					ToolbarFlyout tf = item as ToolbarFlyout;
					CUITreeNode btn = null;
					if (btn == null) {
						if (tb != null) {
							// A row break adds no node of its own; it only sets the flag that
							// opens the next row further down in this same pass.
							if (tb.IsRowBreak)
								bCreateNewRow = true;
							else if (tb.IsSeparator)
								btn = new CUIPanelItemSeparatorNode(tb, mCUIFile);
							else
								btn = new CUIPanelItemNode(tb, mCUIFile);
						} else if (tc != null) {
							btn = new CUIPanelControlNode(tc, mCUIFile);
						} else if (tf != null ) {
							btn = new CUIPanelFlyoutNode(tf, mCUIFile);
							// A flyout whose toolbar reference is listed among its parent's
							// aliases is flagged circular and its children are not populated.
							// Otherwise the flag is cleared and its children are built.
							tf.IsCircular = false;
							if( !tf.Parent.Aliases.Contains(tf.ToolbarReference) )
							{
								btn.PopulateChildNodes();
							}
							else
								tf.IsCircular = true;
						} else
							continue;
					}
					// Runs in the same iteration as the row break, so the new row exists before
					// the next item arrives. A break at the end of the list therefore leaves an
					// empty last row.
					if (bCreateNewRow) {
						++rowIndex;
						bCreateNewRow = false;
						node = new CUIPanelRowNode(rowIndex, idxModifier, mCUIFile, tp, isUpperHalf);
						this.Nodes.Add(node);
					}
					if (btn != null)
						node.Nodes.Add(btn);
				}
			}
			return rowIndex;
		}

		protected override void setNewName(string name) {
			this.Panel.Name = name;
		}
		/// <summary>
		/// Reports a clash when another panel in the parent collection already uses the name. With
		/// no collection, any name is accepted.
		/// </summary>
		protected override bool itemExist(string name) {
			var panels = this.Panel.Parent.Panels;
			if( panels == null )
				return false;
			return !panels.IsNameFree(name);
		}
		/// <summary>
		/// Succeeds only when the parent is the panels container and its panel set still holds this
		/// panel. The panel is removed from workspaces before it leaves the set.
		/// </summary>
		protected override bool OnDeleteElement() {
			var parentNode = CUIParent as CUIPanelsNode;
			if( parentNode == null )
				return false;
			if( parentNode.PanelSet.Panels.Contains(Panel) )
			{
				removeFromWorkspaces(Panel);
				parentNode.PanelSet.Panels.Remove(Panel);
				return true;
			}
			return false;
		}

		/// <summary>
		/// Handles rows dropped onto this panel by moving their toolbar items within the panel's
		/// tool panels and then rebuilding the child nodes. The returned collection is this node's
		/// children.
		/// </summary>
		internal override System.Windows.Forms.TreeNodeCollection OnReorderingNodes(System.Collections.ArrayList nodes,
			System.Windows.Forms.TreeNode insertionNode, bool insertAfter) {
			// If this nodes are of the same type insert there
			if (insertionNode.GetType() == GetType())
				// Parent will handle it
				return parentHandleReordering(nodes, insertionNode, insertAfter);

			System.Windows.Forms.TreeNode insertionNodeParent = getInsertionNode(insertionNode, insertAfter);
			// Dropping rows onto one of the rows being moved changes nothing.
			if (insertionNodeParent == null || !nodes.Contains(insertionNodeParent)) {
				ToolPanel toolPanelUpper = this.Panel.UpperToolPanel;
				ToolPanel toolPanelLower = this.Panel.LowerToolPanel;
				ToolPanel toolPanel;
				CUIPanelRowNode insertionRowNode = insertionNodeParent as CUIPanelRowNode;
				// With no target row, a drop after this node goes to the lower tool panel and a
				// drop before it goes to the upper one. A missing lower tool panel is created and
				// attached at the lower position.
				if (insertionRowNode == null) {
					toolPanel = insertAfter ? toolPanelLower : toolPanelUpper;
					if (toolPanel == null) {
						toolPanel = new ToolPanel(mCUIFile.MenuGroup);
						new ToolPanelRef(toolPanel, this.Panel, PanelPosition.Lower);
						toolPanelLower = toolPanel;
					}
				} else {
					toolPanel = insertionRowNode.ToolPanel;
				}
				ToolbarButton separator;
				// Each non-empty half gets a row break button created with that half as its
				// parent, so appended items begin their own row. Any row break still last in a
				// half is removed once the move is done.
				if (toolPanelUpper.ToolbarItems.Count > 0) {
					separator = new ToolbarButton(toolPanelUpper);
					separator.IsRowBreak = true;
				}
				if (toolPanelLower != null && toolPanelLower.ToolbarItems.Count > 0) {
					separator = new ToolbarButton(toolPanelLower);
					separator.IsRowBreak = true;
				}
				System.Collections.ArrayList items = new System.Collections.ArrayList();
				foreach (var nodeOrig in nodes) {
					if (!(nodeOrig is CUIPanelRowNode))
						continue;
					CUIPanelRowNode aNode = nodeOrig as CUIPanelRowNode;
					items.AddRange(aNode.CUIElements);
					// A moved row that sits above the target row in the same tool panel leaves
					// that panel, so the target row's index drops by one for each such row.
					// Example: moving row 1 onto row 3 makes the target row 2.
					if (insertionRowNode != null && aNode.ToolPanel == toolPanel && aNode.RowIndex < insertionRowNode.RowIndex)
						insertionRowNode.UpdateIndex(-1, true);
				}
				// Items are taken out of whichever half holds them before they are reinserted, so
				// a move within one tool panel does not duplicate them.
				foreach (ToolbarItemBase item in items) {
					if (toolPanelUpper.ToolbarItems.Contains(item))
						toolPanelUpper.ToolbarItems.Remove(item);
					else if (toolPanelLower != null && toolPanelLower.ToolbarItems.Contains(item))
						toolPanelLower.ToolbarItems.Remove(item);
				}
				int dropIndex;
				// A drop on no node or on the separator appends to the end of the chosen tool
				// panel. A drop on a row inserts at that row's first item, keeping the moved items
				// in their collected order.
				if (insertionNodeParent == null || insertionNodeParent is CUIPanelSeparatorNode)
					dropIndex = toolPanel.ToolbarItems.Count;
				else
					dropIndex = toolPanel.indexOfRowStart(insertionRowNode.RowIndex);
				foreach (ToolbarItemBase item in items)
					toolPanel.ToolbarItems.Insert(dropIndex++, item);
				if (toolPanelUpper.ToolbarItems.Count > 0) {
					separator = toolPanelUpper.ToolbarItems[toolPanelUpper.ToolbarItems.Count - 1] as ToolbarButton;
					if (separator != null && separator.IsRowBreak)
						toolPanelUpper.ToolbarItems.Remove(separator);
				}
				if (toolPanelLower != null && toolPanelLower.ToolbarItems.Count > 0) {
					separator = toolPanelLower.ToolbarItems[toolPanelLower.ToolbarItems.Count - 1] as ToolbarButton;
					if (separator != null && separator.IsRowBreak)
						toolPanelLower.ToolbarItems.Remove(separator);
				}
				// Only the upper tool panel is marked modified here.
				rePopulateChildNodes();
				toolPanelUpper.SetIsModified();
			}

			return Nodes;
		}
		/// <summary>
		/// Leaves the drag effect as it was passed in.
		/// </summary>
		internal override void OnCommandListDragOver(CommandList cmdList, ref System.Windows.Forms.DragDropEffects effect) {
			return;
		}
		internal override System.Windows.Forms.TreeNode OnCommandListDrop(CommandListEntry cle, System.Windows.Forms.TreeNode nodeOver,
			MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction) {
			Expand();
			// A bottom drop targets the last child; any other drop targets the node just above the
			// separator, which is the last upper row. If the last child is the separator, the row
			// above it is used. The drop is forwarded to that row as a middle drop, and null is
			// returned when no row is found.
			System.Windows.Forms.TreeNode node = noMode == MultiSelectTreeview.NodeOverMode.Bottom ? LastNode : SeparatorNode.PrevNode;
			if (node is CUIPanelSeparatorNode)
				node = node.PrevNode;
	 		if (node == null || !(node is CUIPanelRowNode))
				return null;
			return (node as CUIPanelRowNode).OnCommandListDrop(cle, node, MultiSelectTreeview.NodeOverMode.Middle, macroAction);
		}

		/// <summary>
		/// Clones a row or a toolbar into a new row of this panel. Returns the last element cloned,
		/// or null when nothing was cloned.
		/// </summary>
		internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode,
			ref MacroCloneAction mAction, ref ContainerCloneAction cAction) {
			object obj = null;
			CUIPanelRowNode pnlSource = sourceNode as CUIPanelRowNode;
			CUIToolbarNode tbSource = sourceNode as CUIToolbarNode;
			CUIPanelRowNode pnlDest;
			// Over a child node, a new row is inserted after the target, or after the previous
			// node for a top drop. Otherwise, including a top drop on the first child, a new row
			// is added to the upper tool panel.
			if (Nodes.Contains(nodeOver) && (noMode != MultiSelectTreeview.NodeOverMode.Top || nodeOver.PrevNode != null)) {
				System.Windows.Forms.TreeNode insertion = noMode == MultiSelectTreeview.NodeOverMode.Top ? nodeOver.PrevNode : nodeOver;
				CUIPanelRowNode pnl = insertion as CUIPanelRowNode;
				CUIPanelSeparatorNode sep = insertion as CUIPanelSeparatorNode;
				if (pnl != null) {
					pnl.insertNewRow(null, null);
					pnlDest = pnl.NextNode as CUIPanelRowNode;
				} else if (sep != null) {
					sep.appendNewRow(null, null);
					// A row appended at the separator becomes the first node after it, which is
					// the first lower row.
					pnlDest = SeparatorNode.NextNode as CUIPanelRowNode;
				} else
					return null;
			} else {
				// create a new row
				pnlDest = this.addPanelRow(this.Panel.UpperToolPanel, this, 0, true, 0);
			}
			// The item at the destination row's row-break index is passed to Clone as the anchor.
			// When that index is past the end of the list, the anchor is null.
			int rowBreakIndex = pnlDest.ToolPanel.indexOfRowBreak(pnlDest.RowIndex);
			ToolbarItemBase tbDest = rowBreakIndex < pnlDest.ToolPanel.ToolbarItems.Count ? pnlDest.ToolPanel.ToolbarItems[rowBreakIndex] : null;
			if (pnlSource != null) {
				foreach (ToolbarItemBase item in pnlSource.CUIElements) {
					ToolbarButton tb = item as ToolbarButton;
					// Row breaks from the source row are not copied, so the clones stay in one
					// row.
					if (tb == null || !tb.IsRowBreak) {
						obj = pnlDest.ToolPanel.ToolbarItems.Clone(item, tbDest);
					}
				}
			} else if (tbSource != null)
				// Cloning all toolbar items into the row
				foreach (ToolbarItemBase item in tbSource.Toolbar.ToolbarItems) {
					obj = pnlDest.ToolPanel.ToolbarItems.Clone(item, tbDest);
				}
			return obj;
		}

		protected override void addContextMenuItems(System.Windows.Forms.ContextMenu cm) {
			addEditMenuItem(cm, "CM_CopyToRibbonPanels", new System.EventHandler(cm_CopyToRibbonPanels_Click) );
			addMenuItem(cm, "CM_Delete", new System.EventHandler(this.cm_Remove_Click), IsEditEnable);
		}
		internal override void cm_Paste_Click(object sender, EventArgs e) {
			// Pasting a copied panel adds it beside this one on the parent, while any other copied
			// item is pasted into this panel. Only the first copied item decides, and nothing
			// happens when the copy list is empty.
			if (MainForm.mainTab.mCopiedItems.Count == 0)
				return;
			if (MainForm.mainTab.mCopiedItems[0] is CUIPanelNode)
				DoPaste(sender, e, bOnParent: true);
			else
				DoPaste(sender, e, bOnParent: false);
		}
		/// <summary>
		/// Adds a row to the upper tool panel.
		/// </summary>
		void appendNewRow(object sender, EventArgs e) {
			Panel pnl = this.Tag as Panel;
			ToolPanel tp = pnl.UpperToolPanel;
			addPanelRow(tp, this, 0, true, 0);
		}
		/// <summary>
		/// Applies modifier to every row after firstnode; rows after the first separator that
		/// follows firstnode get firstPanelOnly set to false. Example: starting at upper row 1,
		/// upper row 2 gets true and the lower rows get false. If firstnode is not a child, nothing
		/// changes.
		/// </summary>
		internal void UpdateRowIndex(CUIPanelRowNode firstnode, int modifier) {
			bool start = false;
			bool firstPanelOnly = true;
			foreach (CUITreeNode i in Nodes) {
				if (i is CUIPanelSeparatorNode) {
					if (start)
						firstPanelOnly = false;
				} else if (!start) {
					if (i == firstnode)
						start = true;
				} else {
					(i as CUIPanelRowNode).UpdateIndex(modifier,firstPanelOnly);
				}
			}
		}
		/// <summary>
		/// Returns the first separator child, or null before the children are built.
		/// </summary>
		internal CUIPanelSeparatorNode SeparatorNode {
			get {
				foreach (CUITreeNode x in this.Nodes ) {
					if (x is CUIPanelSeparatorNode) 
						return x as CUIPanelSeparatorNode;
				}
				return null;
			}
		}
	}
}
