using System;
using System.Collections;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Base for the keyboard container nodes. Every one of them offers to create a temporary
	/// override.
	/// </summary>
	internal class CUIKeyboardCommonNode : CUIContainerTreeNode
	{
		protected CUIKeyboardCommonNode(CustomizationSection cuiFile, Object tag, 
			NodeTypes nodeType, TreeNodeImageIndex imageIndex, string labelOrResourceId, 
			bool isResourceId) : base(cuiFile, tag, nodeType, imageIndex, labelOrResourceId, isResourceId)
		{
		}

		protected override void addContextMenuItems(ContextMenu cm)
		{
			base.addMenuItemSeparator(cm);
			addEditMenuItem(cm, "CM_NewTemporaryOverride", new System.EventHandler(cm_NewTemporaryOverride_Click));

			addContextMenuRenameDelete(cm, null, null, false);
			base.addContextMenuDuplicateCopyPaste(cm);
		}

		private void cm_NewTemporaryOverride_Click(object sender, System.EventArgs e)
		{
			CustomizationSection cui = CUIFile;
			// The override is always added under the temporary-override-keys node of this file,
			// whichever keyboard node was clicked; nothing happens if that node is absent.
			CUITreeNode keys = MSTreeView.FindTemporaryOverrideKeysNode(cui);
			if (keys != null)
				CreateTemporaryOverride(cui, keys);
		}

		public static void CreateTemporaryOverride(CustomizationSection cui, CUITreeNode parentNode)
		{
			MenuGroup cg = cui.MenuGroup;

			// Create a new temp override
			TemporaryOverride newTemp = new TemporaryOverride(cg, cui.CreateNewMenuMacro());

			// Add the Node
			CUITemporaryOverrideNode newTempNode = new CUITemporaryOverrideNode(newTemp, cui);
			
			TreeNodeCollection siblings = parentNode.Nodes;
			int count = siblings.Count;
			// The new node is added after the last sibling, or first when the list is empty.
			CUITreeNode.insertAfterNode(siblings, newTempNode, count == 0 ? null : siblings[count-1]);

			// The new override is registered in the shortcuts table as unassigned, with an empty
			// key, so the table and the tree stay in step.
			ShortcutsEntry entry = new ShortcutsEntry(cui, newTemp, newTemp.ElementID, newTemp.Name, "", 
				new ShortcutsFilter(ShortcutsGroup.Type.TemporaryOverride, ShortcutsGroup.Status.Unassigned));

			MainForm.mainTab.ShortcutsGroup.Add(entry);

			// Update the table to show the current entries
			MainForm.mainTab.ShortcutsGroup.SetEntries(MainForm.mainTab.ShortcutsGroup.Entries, ShortcutsGroup.Type.TemporaryOverride);
			MainForm.mainTab.ShortcutsGroup.ScrollToSingleUid(newTempNode.UidPair);
			newTempNode.EnsureVisible();

			// The label is opened for editing right away so the user names the new override at
			// once.
			CUITreeNode.startLabelEdit2(newTempNode);
		}
	}

	internal class CUIKeyboardShortCutsNode : CUIKeyboardCommonNode
	{
		public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[0];

		public CUIKeyboardShortCutsNode(AcceleratorCollection accls, CustomizationSection cuiFile) : 
			base(cuiFile, accls, NodeTypes.KeyboardShortCuts, TreeNodeImageIndex.KeyboardShortCuts, "TV_KeyboardShortcuts", true)
		{
			// Child nodes start out as a lazy placeholder and are built only on expansion.
			mLazyLoad = true;
		}


		internal override void PopulateChildNodes()
		{
			if (mLazyLoad)
				createLazyNode();
			else
			{
				if (mCUIFile.MenuGroup.Accelerators != null)
				{
					CUIShortcutKeysNode scNode = new CUIShortcutKeysNode(mCUIFile.MenuGroup.Accelerators, mCUIFile);

					Nodes.Add(scNode);
					scNode.PopulateChildNodes();
				}

				if (mCUIFile.MenuGroup.TemporaryOverrides != null)
				{
					CUITemporaryOverridesNode temps = 
						new CUITemporaryOverridesNode(mCUIFile.MenuGroup.TemporaryOverrides, mCUIFile);

					Nodes.Add(temps);
					temps.PopulateChildNodes();
				}
			}
		}

		internal override System.Object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver,
			MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
		{
			CUITreeNode cNode = null;

			// The drop is sent to the matching child container, found by its localized label. For
			// temporary overrides, a container is created when none exists; shortcut keys get no
			// such fallback and return null.
			if (sourceNode is CUIShortcutKeyNode)
			{
				cNode = MSTreeView.FindTreeNode(LocalResources.GetString("TV_ShortcutKeys"), Nodes) as CUITreeNode;
			}
			else if (sourceNode is CUITemporaryOverrideNode)
			{
				cNode = MSTreeView.FindTreeNode(LocalResources.GetString("TV_TemporaryOverrideKeys"), Nodes) as CUITreeNode;
				if (cNode == null)
				{
					TemporaryOverrideCollection col = mCUIFile.MenuGroup.TemporaryOverrides;
					cNode = new CUITemporaryOverridesNode(col, mCUIFile);
				}
			}
			
			if (cNode != null)
				return cNode.OnCloneNode(sourceNode, nodeOver, noMode, ref mAction, ref cAction);
			else
				return null;
		}
	}

	internal class CUIShortcutKeysNode : CUIKeyboardCommonNode
	{
		public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
		{
			new DropPlayloadType(typeof(CUIShortcutKeyNode), AllowedDropType.Child)
		};

		public CUIShortcutKeysNode(AcceleratorCollection accls, CustomizationSection cuiFile) : 
			base(cuiFile, accls, NodeTypes.ShortcutKeys, TreeNodeImageIndex.ShortcutKeys, "TV_ShortcutKeys", true)
		{
		}

		internal override void PopulateChildNodes()
		{
			AcceleratorCollection col = Tag as AcceleratorCollection;
			if (col == null)
				return;

			foreach (MenuAccelerator ma in col)
			{
				CUIShortcutKeyNode scNode = new CUIShortcutKeyNode(ma, mCUIFile);
				Nodes.Add(scNode);
			}
		}

		internal static Object cloneShortcutKey(CustomizationSection cui, CUITreeNode sourceNode, Object insPoint, 
			ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
		{
			MenuAccelerator ma = sourceNode.Tag as MenuAccelerator;
			MenuAccelerator badAcc = insPoint as MenuAccelerator;

			CustomizationElement userInterfaceElement = null;
			if (ma != null)
				userInterfaceElement = cui.MenuGroup.Accelerators.Clone(ma, badAcc);

			return userInterfaceElement;
		}

		internal override System.Object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver,
			MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
		{
			// The insertion point is only used when the drop lands on a shortcut key; otherwise
			// the clone goes in at the collection's default position.
			Object insPoint = (nodeOver as CUIShortcutKeyNode != null) ? 
				CUITreeNode.getInsertionNodeTag(nodeOver,
					(noMode == MultiSelectTreeview.NodeOverMode.Top ? false : true)) : null;

			return cloneShortcutKey(mCUIFile, sourceNode, insPoint, ref mAction, ref cAction);
		}

		internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
		{
			AcceleratorCollection col = Tag as AcceleratorCollection;
			return reOrderingNodes(col, nodes, insertionNode, insertAfter);
		}

		internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode,
			MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
		{
			// Controls cannot become shortcut keys.
			if (cle.Source == CommandList.kControl)
				return null;

			MenuMacro newMenuMacro = cloneMenuMacro(mCUIFile, cle.MenuMacro);
			if (newMenuMacro == null)
				return null;

			// Any drop mode other than Top means insert after.
			bool insertAfter = (noMode == MultiSelectTreeview.NodeOverMode.Top ? false : true);				
			TreeNode iNode = getInsertionNode(insertionNode, insertAfter);
			// The index is taken from the parent's Nodes, yet it is used both for the accelerator
			// position and for inserting into this node's Nodes, past whose end (Mono's Insert
			// does not take such an index as the end) the new key goes last.
			int insertIndex = getInsertionIndex(Parent.Nodes, iNode);
			MenuAccelerator newAccelerator = new MenuAccelerator(newMenuMacro, mCUIFile.MenuGroup, insertIndex);
			TreeNode newNode = new CUIShortcutKeyNode(newAccelerator, mCUIFile);
			Nodes.Insert(Math.Min(insertIndex, Nodes.Count), newNode);
			// Listed in the shortcuts table as the table lists the file's keys, so a key it is given enters the key map.
			MainForm.mainTab.ShortcutsGroup.Add(new ShortcutsEntry(mCUIFile, newAccelerator, newAccelerator.ElementID, newAccelerator.Name, "",
				new ShortcutsFilter(ShortcutsGroup.Type.Accelerator, ShortcutsGroup.Status.Active)));

			return newNode;
		}
	}

	/// <summary>
	/// A shortcut key is labelled and renamed through its macro, so renaming the key renames the
	/// macro it uses.
	/// </summary>
	internal class CUIShortcutKeyNode : CUIToolbarItemNode
	{
		public static new DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
		{
			new DropPlayloadType(typeof(CUIShortcutKeyNode), AllowedDropType.Sibling)
		};

		public CUIShortcutKeyNode(MenuAccelerator menuAccl, CustomizationSection cuiFile) : 
			base(cuiFile, menuAccl, NodeTypes.ShortcutKey, TreeNodeImageIndex.ShortcutKey, null, false)
		{
			UpdateLabel();
		}

		internal override void UpdateLabel()
		{
			MenuAccelerator ma = Tag as MenuAccelerator;
			if (ma != null && ma.MacroID != null)
			{
				MenuMacro mm = mCUIFile.getMenuMacro(ma.MacroID);
				if (mm != null && mm.macro != null)
					Text = Util.ReplaceNewLineWithSpace(mm.macro.Name);
				else
					Text = LocalResources.GetString("TV_None");
			}
		}

		internal override Object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver,
			MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
		{
			Object insPoint = CUITreeNode.getInsertionNodeTag(nodeOver,
					(noMode == MultiSelectTreeview.NodeOverMode.Top ? false : true));

			return CUIShortcutKeysNode.cloneShortcutKey(mCUIFile, sourceNode, insPoint, ref mAction, ref cAction);
		}

		internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode,
			MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
		{
			return parentHandleCommandListDrop(cle, insertionNode, noMode, macroAction);
		}

		protected override bool OnDeleteElement()
		{
			AcceleratorCollection col = Parent.Tag as AcceleratorCollection;
			if (col != null)
			{
				MenuAccelerator ma = Tag as MenuAccelerator;
				// The shortcuts-table entry is removed before the collection is checked, so it is
				// dropped even when the accelerator is no longer in the collection.
				MainForm.mainTab.ShortcutsGroup.removeEntry(mCUIFile, ma.ElementID);
				if (col.Contains(ma))
				{
					col.Remove(ma);
					return true;
				}
			}

			return false;
		}

		protected override void setNewName(string name)
		{
			MenuAccelerator ma = Tag as MenuAccelerator;
			if (ma.MacroID != null)
			{
				MenuMacro mm = mCUIFile.getMenuMacro(ma.MacroID);
				if (mm != null && mm.macro != null)
					mm.macro.Name = name;
			}
		}

		internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
		{
			return parentHandleReordering(nodes, insertionNode, insertAfter);
		}

		protected override void addContextMenuItems(ContextMenu cm)
		{
			addContextMenuRenameDelete(cm, new System.EventHandler(cm_Rename_Click), new System.EventHandler(cm_Remove_Click), true);
			base.addContextMenuDuplicateCopyPaste(cm);
		}

		internal override void cm_Paste_Click(object sender, System.EventArgs e)
		{
			DoPaste(sender, e, true);
		}
	}

	internal class CUITemporaryOverridesNode : CUIKeyboardCommonNode
	{
		public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
		{
			new DropPlayloadType(typeof(CUITemporaryOverrideNode), AllowedDropType.Child)
		};

		public CUITemporaryOverridesNode(TemporaryOverrideCollection overrides, CustomizationSection cuiFile) : 
			base(cuiFile, overrides, NodeTypes.TemporaryOverrides, TreeNodeImageIndex.TemporaryOverrides, 
			"TV_TemporaryOverrideKeys", true)
		{
		}
	
		/// <summary>
		/// Code for one shift override: 1 for left, 2 for right. The value 3 marks a name that has
		/// both.
		/// </summary>
		private int shiftCode(TemporaryOverride ovr)
		{
			return (ovr.IsLeftShiftKey() ? 1 : 2);
		}

		internal override void PopulateChildNodes()
		{
			TemporaryOverrideCollection temps = Tag as TemporaryOverrideCollection;
			if (temps == null)
				return;

			// We need to unify the shift-key entries
			Hashtable shift = new Hashtable();
			foreach(TemporaryOverride ovr in temps)
			{
				if (ovr.IsShiftKey())
				{
					string nm = ovr.Name;
					if (shift.ContainsKey(nm))
						shift[nm] = 3;
					else
						shift[nm] = this.shiftCode(ovr);
				}
			}

			foreach(TemporaryOverride ovr in temps)
			{
				// Skip the right shifts if there is a left
				if (ovr.IsShiftKey())
				{
					string nm = ovr.Name;
					// Second pass: for a name marked 3, only the left entry gets a node, so the
					// pair appears as one entry in the tree.
					if ((Int32)shift[nm] == 3 && ovr.IsRightShiftKey())
						continue;
				}

				CUITemporaryOverrideNode tempNode = new CUITemporaryOverrideNode(ovr, mCUIFile);
				Nodes.Add(tempNode);
			}
		}

		internal override void OnCommandListDragOver(CommandList cmdList, ref DragDropEffects effect)
		{
			// Commands cannot be dropped onto the override container.
			effect = DragDropEffects.None;
		}

		internal static Object cloneOverride(CustomizationSection cui, CUITreeNode sourceNode, 
			Object insPoint, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
		{
			CustomizationElement overrideElement = null;
			TemporaryOverride sourceOvr = sourceNode.Tag as TemporaryOverride;
			TemporaryOverride dropPointOvr = insPoint as TemporaryOverride;
			TemporaryOverride targetOvr = null;
			string origMacroID = null;

			TemporaryOverrideCollection tempCol = cui.MenuGroup.TemporaryOverrides;

			// A free name is cloned straight away. A taken name throws, copies under a new name,
			// or replaces, depending on cAction.
			bool nameIsFree = tempCol.IsNameFree(sourceOvr.Name);

			if (!nameIsFree)
			{
				if (cAction == ContainerCloneAction.duplicateContainers)
					throw new DuplicateContainerException(origMacroID);

				if (cAction == ContainerCloneAction.copyContainers)
				{
					int i = 0;
					string newName = LocalAPIResources.GetString("CSTW_CopyOf") + sourceNode.Text.ToString();
					// Example: if "Copy of X" is taken, then "Copy of X1", "Copy of X2" and so on
					// are tried until one is free.
					while (!tempCol.IsNameFree(newName) || tempCol.FindTemporaryOverrideWithName(newName) != null)
					{
						i++;
						newName = LocalAPIResources.GetString("CSTW_CopyOf") + sourceNode.Text.ToString() + i.ToString();
					}

					targetOvr = new TemporaryOverride(cui.MenuGroup, sourceOvr,
						cui.MenuGroup.TemporaryOverrides.IndexOf(dropPointOvr));
					targetOvr.Name = newName;

					return targetOvr;
				}
				else if (cAction == ContainerCloneAction.replaceContainers)
				{
					// targetOvr is always null here, so the existing override is looked up by the
					// source node's label.
					if (targetOvr == null)
						targetOvr = tempCol.FindTemporaryOverrideWithName(sourceNode.Text.ToString());

					if (targetOvr != null)
						targetOvr.Replace(sourceOvr);

					return targetOvr;
				}
			}

			// A taken name with any other cAction also reaches this clone.
			if (sourceOvr != null)
				overrideElement = cui.MenuGroup.TemporaryOverrides.Clone(sourceOvr, dropPointOvr);

			return overrideElement;
		}

		internal override System.Object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver,
			MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
		{
			Object insPoint = (nodeOver as CUITemporaryOverrideNode != null) ? 
				CUITreeNode.getInsertionNodeTag(nodeOver,
				(noMode == MultiSelectTreeview.NodeOverMode.Top ? false : true)) : null;

			return cloneOverride(mCUIFile, sourceNode, insPoint, ref mAction, ref cAction);
		}

		internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
		{
			TemporaryOverrideCollection col = Tag as TemporaryOverrideCollection;
			return reOrderingNodes(col, nodes, insertionNode, insertAfter);
		}

		internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode,
			MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
		{
			return null;
		}
	}
}
