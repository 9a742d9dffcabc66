/*
 * Top-level tree node for the panel collection, with one CUIPanelNode child per panel. Children
 * load lazily: until lazy mode is left, PopulateChildNodes only adds a placeholder. Workspace
 * mode, reordering and cloning are handed to the panel nodes or to the shared collection helpers.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using System.Windows.Threading;

namespace Autodesk.AutoCAD.Customization {
	internal class CUIPanelsNode : CUIContainerTreeNode {
		public CUIPanelsNode(PanelCollection pc, CustomizationSection cuiFile)
			: base(cuiFile, pc, NodeTypes.Panels, TreeNodeImageIndex.ESWDashboard, "TV_Panels", true) {
				// Starts in lazy mode, so the first population only creates the placeholder node.
				mLazyLoad = true;
		}
		internal PanelSet PanelSet {
			get { return mCUIFile.MenuGroup.DashboardPanelSet; }
		}
		public PanelCollection Panels {
			get { return Tag as PanelCollection; }
		}

		public void EnterPopulateWorkspaceMode(Workspace ws) {
			// The real panel nodes must exist before each one can hide its rows, so lazy mode is
			// left first. The loop casts each child, so every child must be a CUIPanelNode at this
			// point.
			if (mLazyLoad)
				exitLazyLoadMode();
			foreach (CUIPanelNode pnl in Nodes)
				pnl.EnterPopulateWorkspaceMode(ws);
		}

		public void ExitPopulateWorkspaceMode() {
			foreach (CUIPanelNode pnl in Nodes)
				pnl.ExitPopulateWorkspaceMode();
		}
		internal override void PopulateChildNodes() {
			if (mLazyLoad) {
				createLazyNode();
				return;
			}
			if (Panels != null) {
				foreach (Panel item in Panels) {
					CUIPanelNode node = new CUIPanelNode(item, mCUIFile);
					Nodes.Add(node);
					node.PopulateChildNodes();
				}
			}
		}
		internal override System.Windows.Forms.TreeNodeCollection OnReorderingNodes(System.Collections.ArrayList nodes,
															   System.Windows.Forms.TreeNode insertionNode, bool insertAfter) {
			return reOrderingNodes(this.Panels, nodes, insertionNode, insertAfter);
		}

		internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode,
						ref MacroCloneAction mAction, ref ContainerCloneAction cAction) {
			CUIPanelNode pnlSource = sourceNode as CUIPanelNode;
			CustomizationSection docSource = sourceNode.CUIFile;
			CustomizationElement el = null;
			// The panel at the drop position, or null when the drop is on this container itself.
			Panel p = nodeOver != this ? getInsertionNodeTag(nodeOver, noMode != MultiSelectTreeview.NodeOverMode.Top) as Panel : null;
			if (pnlSource != null) {
				// Only panel nodes are cloned. The clone is added to workspaces and returned; any
				// other source returns null.
				el = Panels.Clone(pnlSource.Tag as Panel, p, ref cAction);
				addToWorkspaces(el);
			}
			return el;
		}

		protected void CM_CopyToRibbonPanel_Click(object sender, EventArgs e) {
			cm_CopyToRibbonPanels_Click(sender, e);
		}
	}
}
