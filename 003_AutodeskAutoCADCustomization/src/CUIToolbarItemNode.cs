using System;
using System.Windows.Forms;
using Autodesk.AutoCAD.Customization.Properties;
using System.Collections;

namespace Autodesk.AutoCAD.Customization
{
	#region CUI Toolbar Item Nodes
	/// <summary>
	/// Tree node for one toolbar item. Subclasses cover separators, controls and shortcut keys.
	/// </summary>
	internal class CUIToolbarItemNode : CUIItemTreeNode
	{
        /// <summary>
        /// Every item kind may be dropped beside another item, including nested toolbars, flyouts
        /// and menus.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
        {
            new DropPlayloadType(typeof(CUIToolbarItemNode), AllowedDropType.Sibling),                   // Standard menu items
            new DropPlayloadType(typeof(CUIToolbarItemSeparatorNode), AllowedDropType.Sibling),          // Separator
            new DropPlayloadType(typeof(CUIToolbarControlNode), AllowedDropType.Sibling),                // Toolbar controls
            new DropPlayloadType(typeof(CUIToolbarNode), AllowedDropType.Sibling),                       // Nested Toolbar
            new DropPlayloadType(typeof(CUIToolbarFlyoutNode), AllowedDropType.Sibling),                 // Flyouts
			new DropPlayloadType(typeof(CUIMenuNode), AllowedDropType.Sibling)
        };

		internal ToolbarButton ToolbarButton { get { return Tag as ToolbarButton; } }

		protected CUIToolbarItemNode(CustomizationSection cuiFile, object tag, NodeTypes nodeType, TreeNodeImageIndex imageIndex, 
			string labelOrResourceId, bool isResourceId) : base(cuiFile, tag, nodeType, imageIndex, labelOrResourceId, isResourceId)
		{
		}

		public CUIToolbarItemNode(ToolbarButton tb, CustomizationSection cuiFile) : 
			base(cuiFile, tb, NodeTypes.ToolBarItem, TreeNodeImageIndex.Command, null, false)
		{
			UpdateLabel();
		}

		internal override void UpdateLabel()
		{
			if (ToolbarButton != null)
				Text = Util.ReplaceNewLineWithSpace(ToolbarButton.Name);
		}

		internal override void OnCommandListDragOver(CommandList cmdList, ref DragDropEffects effect)
		{
			// Inside a toolbar, the drop is refused if even one entry is a dashboard or ribbon
			// control; all other entries leave the effect as it is.
			if (Parent as CUIAbstractToolbarNode != null && cmdList != null && cmdList.Count > 0)
			{
				foreach (CommandListEntry cle in cmdList)
					if (cle.IsDashboardControl || cle.IsRibbonControl)
					{
						effect = DragDropEffects.None;
						break;
					}
			}
			else
				base.OnCommandListDragOver(cmdList, ref effect);
		}

		protected override bool OnDeleteElement()
		{
			// When the parent is a flyout, the item actually lives in the toolbar the flyout
			// targets, not in the parent's Tag.
			Toolbar tb = Parent.Tag as Toolbar;
			CUIToolbarFlyoutNode parentFlyout = Parent as CUIToolbarFlyoutNode;
			if (parentFlyout != null)
				tb = parentFlyout.Toolbar;

			// This returns false, without removing anything, when the toolbar cannot be resolved
			// or the item is no longer in its list.
			if (tb != null && Tag != null)
				if (tb.ToolbarItems.Contains(ToolbarButton))
				{
					tb.ToolbarItems.Remove(ToolbarButton);
					return true;
				}
				else
					return false;
			else
				return false;
		}

		internal override System.Object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver,
			MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
		{
			return parentHandleCloning(sourceNode, nodeOver, noMode, ref mAction, ref cAction);
		}

		internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode,
			MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
		{
			Toolbar tb = Parent.Tag as Toolbar;
			CUIToolbarFlyoutNode parentFlyout = Parent as CUIToolbarFlyoutNode;
			if (parentFlyout != null)
				tb = parentFlyout.Toolbar;

			return CUIToolbarNode.commandListDrop(mCUIFile, tb, Parent, cle, insertionNode, noMode, macroAction);
		}

		internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
		{
			return parentHandleReordering(nodes, insertionNode, insertAfter);
		}

		internal override bool IsPasteAllowed()
		{
			// Pasting is blocked when the copied set holds any dashboard or ribbon control, the
			// same rule the drag-over check applies.
			foreach(object obj in MainForm.mainTab.mCopiedItems)
				if (obj != null && obj as CommandListEntry != null)
				{
					CommandListEntry cle = obj as CommandListEntry;
					if (cle.IsDashboardControl || cle.IsRibbonControl)
						return false;
				}

			return base.IsPasteAllowed();
		}

		protected override void addContextMenuItems(ContextMenu cm)
		{
			base.addEditMenuItem(cm, "CM_InsertSeparator", new System.EventHandler(insertToolbarItemSeparator));
			base.addMenuItemSeparator(cm);

			base.addEditMenuItem(cm, "CM_NewToolbar", new System.EventHandler(cm_NewToolbar_Click));
			base.addEditMenuItem(cm, "CM_NewFlyout", new System.EventHandler(insertNewFlyout));

			addContextMenuRenameDelete(cm, null, new System.EventHandler(cm_Remove_Click), true);
			base.addContextMenuDuplicateCopyPaste(cm);
		}

		internal override void cm_Paste_Click(object sender, System.EventArgs e)
		{
			// The true argument makes the paste happen next to this item rather than inside it.
			DoPaste(sender, e, true);
		}

		private void insertToolbarItemSeparator(object sender, System.EventArgs e)
		{
			addToolbarItemSeparator(CUIParent, this);
		}

		private void insertNewFlyout(object sender, EventArgs e)
		{
			addToolbarFlyout(CUIParent, this);
		}
	}

	internal class CUIToolbarItemSeparatorNode : CUIToolbarItemNode
	{
		public CUIToolbarItemSeparatorNode(ToolbarButton tb, CustomizationSection cuiFile):
			base(cuiFile, tb, NodeTypes.ToolBarItemSeparator, TreeNodeImageIndex.Command, "--", false)
		{
		}
	}

	internal class CUIToolbarControlNode : CUIToolbarItemNode
	{
		internal ToolbarControl ToolbarControl
		{
			get { return Tag as ToolbarControl; }
		}

		public CUIToolbarControlNode(ToolbarControl tc, CustomizationSection cuiFile) : 
			base(cuiFile, tc, NodeTypes.ToolBarControlItem, TreeNodeImageIndex.Command, null, false)
		{
			UpdateLabel();
		}

		internal override void UpdateLabel()
		{
			// The label is a localized string looked up by the control type's name, using the
			// PROP_Value_ prefix.
			Text = LocalResources.GetString("PROP_Value_" + ToolbarControl.ControlType.ToString());
		}

		protected override bool OnDeleteElement()
		{
			Toolbar tb = Parent.Tag as Toolbar;
			CUIToolbarFlyoutNode parentFlyout = Parent as CUIToolbarFlyoutNode;
			if (parentFlyout != null)
				tb = parentFlyout.Toolbar;

			if (tb != null && Tag != null)
				if (tb.ToolbarItems.Contains(ToolbarControl))
				{
					tb.ToolbarItems.Remove(ToolbarControl);
					return true;
				}
				else
					return false;
			else
				return false;
		}
	}
	#endregion CUI Toolbar Item Nodes
}
