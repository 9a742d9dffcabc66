/*
 * Base classes for ribbon item nodes in the customization tree. CUIRibbonItemNode creates the node
 * type that matches a ribbon item and routes command list drops to the handler for its parent's
 * kind. It also builds the item's context menu, which depends on whether the item sits in a quick
 * access toolbar or a ribbon row.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Leaf ribbon node that only adds access to the menu group's ribbon root.
	/// </summary>
	internal class CUIRibbonItemTreeNode : CUIItemTreeNode {
		protected CUIRibbonItemTreeNode(CustomizationSection cuiFile, Object tag,
					NodeTypes nodeType, TreeNodeImageIndex imageIndex, string labelOrResourceId,
					bool isResourceId)
			: base(cuiFile, tag, nodeType, imageIndex, labelOrResourceId, isResourceId) {
		}
		protected RibbonRoot Ribbon { get { return this.CUIFile.MenuGroup.RibbonRoot; } }
	}
	internal abstract class CUIRibbonItemNode : CUIRibbonContainerTreeNode {
		public CUIRibbonItemNode(CustomizationSection cuiFile, Object tag,
					NodeTypes nodeType, TreeNodeImageIndex imageIndex, string labelOrResourceId,
					bool isResourceId)
			: base(cuiFile, tag, nodeType, imageIndex, labelOrResourceId, isResourceId) {
		}
		/// <summary>
		/// A drop onto a sibling of the same type is handled by the parent; other drops use the
		/// base behaviour.
		/// </summary>
		internal override System.Windows.Forms.TreeNodeCollection OnReorderingNodes(System.Collections.ArrayList nodes,
															   System.Windows.Forms.TreeNode insertionNode, bool insertAfter) {
			// If this nodes are of the same type insert there
			if (insertionNode.GetType() == GetType())
				// Parent will handle it
				return parentHandleReordering(nodes, insertionNode, insertAfter);
			return base.OnReorderingNodes(nodes, insertionNode, insertAfter);
		}

		internal override System.Windows.Forms.TreeNode OnCommandListDrop(CommandListEntry cle, System.Windows.Forms.TreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction) {
			// Only menu macros and ribbon controls can be dropped on a ribbon item.
			if (!cle.isMenuMacro && !cle.IsRibbonControl)
				return null;
			System.Windows.Forms.TreeNode node = null;
			// The drop goes to the handler for the parent's kind, checked in this order: fold
			// panel, any other ribbon item (row handling), a workspace quick access toolbar
			// resolved through its toolbar id, then a quick access toolbar. Any other parent gives
			// null.
			if (Parent.Tag is RibbonFoldPanel)
				node = CUIRibbonFoldPanelNode.CommandListDrop(CUIFile, Parent.Tag as RibbonItem, Parent, cle, nodeOver, noMode, macroAction);
			else if (Parent.Tag is RibbonItem)
				node = CUIRibbonRowNode.CommandListDrop(CUIFile, Parent.Tag as RibbonItem, Parent, cle, nodeOver, noMode, macroAction);
			else if (Parent.Tag is WorkspaceQuickAccessToolbar) {
				WorkspaceQuickAccessToolbar item = Parent.Tag as WorkspaceQuickAccessToolbar;
				QuickAccessToolbar qat = CUIFile.getQuickAccessToolbar(item.ToolbarId);
				node = CUIQATToolbarNode.commandListDrop(CUIFile, qat, Parent, cle, nodeOver, noMode, macroAction);
			} else if (Parent.Tag is QuickAccessToolbar) {
				QuickAccessToolbar item = Parent.Tag as QuickAccessToolbar;
				node = CUIQATToolbarNode.commandListDrop(CUIFile, item, Parent, cle, nodeOver, noMode, macroAction);
			}
			return node;
		}
		/// <summary>
		/// Returns null for tags that are not ribbon items or are hidden in the editor. Type checks
		/// run in this order and the first match wins, so split buttons are tested before command
		/// buttons and plain buttons. A ribbon item that matches none of the types also yields
		/// null.
		/// </summary>
		internal static CUIRibbonContainerTreeNode Create(CustomizationSection cuiFile, Object tag) {
			RibbonItem item = tag as RibbonItem;
			if (item == null)
				return null;
			if (item.IsHiddenInEditor)
				return null;
			CUIRibbonContainerTreeNode node = null;
			if ( tag is RibbonSplitButton ) {
				node = new CUIRibbonSplitButtonNode(tag as RibbonSplitButton, cuiFile);
			} 
			else if ( tag is RibbonCommandButton ) {
				node = new CUIRibbonCommandButtonNode(tag as RibbonCommandButton, cuiFile);
			} else if ( tag is RibbonButton ) {
				node = new CUIRibbonButtonNode(tag as RibbonButton, cuiFile);
			} else if ( tag is RibbonToggleButton ) {
				node = new CUIRibbonToggleButtonNode(tag as RibbonToggleButton, cuiFile);
			}
			else if ( tag is RibbonDataBoundDropDown ) {
				node = new CUIRibbonDataBoundDropDownNode(tag as RibbonDataBoundDropDown, cuiFile);
			} else if ( tag is RibbonControlBase ) {
				node = new CUIRibbonControlNode(tag as RibbonControlBase, cuiFile);
			} else if (tag is RibbonSeparator) {
				node = new CUIRibbonItemSeparatorNode(tag as RibbonSeparator, cuiFile);
			} else if (tag is RibbonFoldPanel) {
				node = new CUIRibbonFoldPanelNode(tag as RibbonFoldPanel, cuiFile);
			} else if (tag is RibbonRowPanel) {
				node = new CUIRibbonRowPanelNode(tag as RibbonRowPanel, cuiFile);
			}
			return node;
		}

		protected override void addContextMenuItems(System.Windows.Forms.ContextMenu cm) {
			// Items in a quick access toolbar, directly or inside a split button there, get
			// separator, new toolbar and new drop-down entries. Duplicate appears only under a
			// ribbon row. Rename/delete and Copy are always added, and Paste is enabled only when
			// pasting is allowed and editing is enabled.
			bool fQat = Parent is CUIQATToolbarNode;
			bool fRibbon = Parent is CUIRibbonRowNode;
			if( !fQat && Parent is CUIRibbonSplitButtonNode )
			{
				CUIRibbonSplitButtonNode split = Parent as CUIRibbonSplitButtonNode;
				if (split != null)
					fQat = split.Parent is CUIQATToolbarNode;
			}
			if (fQat) {
				addEditMenuItem(cm, "CM_InsertSeparator", new System.EventHandler(appendQATToolbarItemSeparator));
				addEditMenuItem(cm, "CM_New_QuickAccessToolbar", new System.EventHandler(cm_NewQATToolbar_Click));
				addEditMenuItem(cm, "CM_NewDropdown", new System.EventHandler(appendQATToolbarNewFlyout));
			}
			addContextMenuRenameDelete(cm, null, new System.EventHandler(this.cm_Remove_Click), true);
			addMenuItemSeparator(cm);
			if (fRibbon)
				addMenuItem(cm, "CM_Duplicate", new System.EventHandler(this.cm_Duplicate_Click), IsEditEnable);
			addMenuItem(cm, "CM_Copy", new System.EventHandler(this.cm_Copy_Click), true);
			addMenuItem(cm, "CM_Paste", new System.EventHandler(this.cm_Paste_Click), IsPasteAllowed() && IsEditEnable);
		}
		/// <summary>
		/// Inserts a quick access toolbar separator, passing this node as both arguments.
		/// </summary>
		void appendQATToolbarItemSeparator(object sender, EventArgs e) {
			addQATToolbarItemSeparator(this, this);
		}
	}
}
