/*
 * Tree nodes for the customization editor that stand for a main customization file, its group of
 * partial files, each loaded partial file, and a partial file that could not be resolved. The main
 * file node builds its label from the menu group name and read-only state, and offers rename,
 * restore and reset. It also has a workspace-population mode. EnterPopulateWorkspaceMode sets
 * checkbox states, hands off to the child nodes and detaches nodes that take no part in
 * workspaces; ExitPopulateWorkspaceMode must follow it to put them back and clear the checkboxes.
 * The partial-files node reorders the PartialCuiFiles name list on drag-and-drop and rebuilds its
 * children to match, while the partial and unresolved file nodes unload, save as or re-browse a
 * file and then refresh the tree.
 */
namespace Autodesk.AutoCAD.Customization
{
	using System;
	using System.Windows.Forms;
	using System.Collections;
	using System.Data;
	using Autodesk.Windows;
	using Autodesk.AutoCAD.Interop;
	using System.IO;
	using Autodesk.AutoCAD.Internal.Windows;
	using Autodesk.AutoCAD.Internal;
	using Autodesk.AutoCAD.Interop.Common;
	
	//------------------------------------------------------------------
	// LabelTreeNode — a leaf node for viewing purpose only (NODE_LABEL) 
	//------------------------------------------------------------------
	internal class CUILabelTreeNode : CUITreeNode
	{
		#region Initialization
		public CUILabelTreeNode()
		{
		}
		#endregion
	}

	
	//--------------------------------------------------------------------
	// abstract ContainerTreeNode — an interior tree node for viewing purpose
	//--------------------------------------------------------------------
	public abstract class CUIContainerTreeNode : CUITreeNode
	{
		#region Initialization

		protected CUIContainerTreeNode(CustomizationSection cuiFile, object tag, NodeTypes nodeType, TreeNodeImageIndex imageIndex, string labelOrResourceId, bool isResourceId) : base(cuiFile, tag, nodeType, imageIndex, labelOrResourceId, isResourceId)
		{
		}

	
		#endregion

	}

	//--------------------------------------------------------------------
	// abstract ItemTreeNode — an leaf tree node for viewing purpose
	//--------------------------------------------------------------------
	internal abstract class CUIItemTreeNode : CUITreeNode
	{
		#region Initialization
		protected CUIItemTreeNode(CustomizationSection cuiFile, object tag, NodeTypes nodeType, TreeNodeImageIndex imageIndex, string labelOrResourceId, bool isResourceId) : base(cuiFile, tag, nodeType, imageIndex, labelOrResourceId, isResourceId)
		{
		}
		#endregion
	}




	//---------------------------------------
	// MainCUIFileNode — an interior tree node
	//---------------------------------------
	
	internal class CUIMainCUIFileNode : CUIContainerTreeNode 
	{
		#region Initialization
		
		/// <summary>
		/// Used by subclasses such as CUIPartialCUIFileNode; the tag is passed as null here and set
		/// by the subclass after this constructor runs, and the label comes from UpdateLabel, not
		/// from a resource id.
		/// </summary>
		protected CUIMainCUIFileNode(CustomizationSection cuiFile, NodeTypes nodeType, TreeNodeImageIndex imageIndex) : base(cuiFile, null, nodeType, imageIndex, null, false)
		{
			UpdateLabel();
		}
		/// <summary>
		/// Main file node: Tag is set to the section so that the CustomizationSection helper and
		/// setNewName can reach it; UpdateLabel then builds the label from mCUIFile.
		/// </summary>
		public CUIMainCUIFileNode(CustomizationSection cuiFile) : base(cuiFile, null, NodeTypes.Unknown,
				TreeNodeImageIndex.AutoCAD, null, false)
		{
			if (CUIFile == null)
			{
				string menuGroupName = Text;
			}
			else
			{
				string menuGroupName = CUIFile.MenuGroupName;
			}
			Tag = cuiFile;
			UpdateLabel();
		}
		#endregion
		#region Accessors/Mutators
		/// <summary>
		/// The label is the menu group name, plus a parenthesised read-only suffix when the file is
		/// read-only. The enterprise suffix is chosen when the file name equals
		/// MainForm.EnterpriseCUIPath in a case-insensitive comparison; any other read-only file
		/// gets the DLG_ReadOnly text.
		/// </summary>
		internal override void UpdateLabel()
		{
			Text = mCUIFile.MenuGroupName;
			if (mCUIFile.ReadOnly)
			{
				if (string.Compare(mCUIFile.CUIFileName, MainForm.EnterpriseCUIPath, true) == 0)
					Text += " (" + LocalResources.GetString("DLG_EnterpriseReadOnly") + ")";
				else // Standard / Partial
					Text += " (" + LocalResources.GetString("DLG_ReadOnly") + ")";
			}
		}
		#endregion
		#region Helper
		/// <summary>
		/// Yields null whenever Tag is not a CustomizationSection, so callers must check before
		/// use.
		/// </summary>
		private CustomizationSection CustomizationSection
		{
			get 
			{
				return Tag as CustomizationSection;
			}
		}

		
		/// <summary>
		/// Renames the tagged section's menu group and flags the Header items of CUIFile's menu
		/// group as modified so the rename is saved; when Tag is not a section it does nothing.
		/// </summary>
		protected override void setNewName(string name)
		{
			if (CustomizationSection != null)
			{
				CustomizationSection.MenuGroup.Name = name;
				CUIFile.MenuGroup.SetModifiedItems(MenuGroup.ItemsCollection.Header);
			}
		}
		/// <summary>
		/// Offers rename only, with a null delete handler. The restore and reset entries show the
		/// file name in upper case and are enabled by the CUIFileDoc CanBeRestored and CanBeReset
		/// flags.
		/// </summary>
		protected override void addContextMenuItems(ContextMenu cm)
		{
			addContextMenuRenameDelete(cm,
				new EventHandler(cm_Rename_Click), null,
				false);
			string nq = Path.GetFileName(CUIFile.CUIFileName).ToUpper();
			addMenuItemEx(cm, string.Format(LocalResources.GetString("CM_RestoreBakCUIFile"), nq),
				new EventHandler(cm_Restore_Click), CUIFileDoc.CanBeRestored);
			addMenuItemEx(cm, string.Format(LocalResources.GetString("CM_ResetCUIFile"), nq),
				new EventHandler(cm_Reset_Click), CUIFileDoc.CanBeReset);
		}
		private void cm_Reset_Click(object sender, EventArgs e)
		{
			handleRestoreReset(true);
		}
		private void cm_Restore_Click(object sender, EventArgs e)
		{
			handleRestoreReset(false);
		}
		/// <summary>
		/// reset true shows the reset dialog, false the restore-backup dialog; the dialog receives
		/// the file path under the PathAndCUIxFileName key. Nothing changes unless Show returns the
		/// value held in Yes. After the restore the tree is repopulated keeping the current
		/// selection, initWSCURRENT is called on MainForm and focus returns to the tree control.
		/// </summary>
		private void handleRestoreReset(bool reset)
		{
			System.Collections.Generic.Dictionary<string, string> cinfo = new System.Collections.Generic.Dictionary<string, string>();
			cinfo.Add("PathAndCUIxFileName", CUIFile.CUIFileName);

			string td = (reset) ? Autodesk.AutoCAD.Internal.QuadatorTaskDialogs.CUIReset : Autodesk.AutoCAD.Internal.QuadatorTaskDialogs.CUIRestoreBackup;
			TaskDialog ctd = TaskDialog.CreateFromFile(QuadatorTaskDialogs.Source(), td, cinfo);
			int Yes = 1001;
			if (ctd.Show(MainForm.mainTab.Handle) != Yes)
				return;
			
			CUIFileDoc.RestoreBackup(reset);
			// Assumes the control two parents up is a CustomizeTreeView; the cast result is used
			// without a null check.
			CustomizeTreeView ctv = TreeView.Parent.Parent as CustomizeTreeView;
			ctv.OnRepopulateKeepCurrent();
			MainForm.initWSCURRENT();
			ctv.TreeViewControl.Select();
		}
		/// <summary>
		/// Case-insensitive check. A name equal to this node's own label counts as free, so
		/// renaming to the same name in a different case is allowed; otherwise the name is taken
		/// when cuiFileFromGroup finds a file with that group name.
		/// </summary>
		protected override bool itemExist(string name)
		{
			string name2 = name.ToUpper();
			return (name2 != Text.ToUpper() && cuiFileFromGroup(name2) != null);
		}
		#endregion

		#region Workspace

		/// <summary>
		/// Nodes detached by EnterPopulateWorkspaceMode, held until ExitPopulateWorkspaceMode
		/// re-adds them and clears the list.
		/// </summary>
		protected System.Collections.ArrayList mHiddenNodes = new System.Collections.ArrayList();
		/// <summary>
		/// Child index of the partial-files node recorded on entry; -1 means no such node has been
		/// seen, and Exit then skips the save-and-reinsert step.
		/// </summary>
		private int mPartialCuiFilesIndex = -1;
		/// <summary>
		/// Clears this node's check state, then handles each child by type. Menus, toolbars and
		/// panels get checkbox state 1 and enter the mode themselves, QAT toolbars get state 0, and
		/// each partial file node recurses into this same method. The ribbon root keeps only its
		/// tabs node, and the main document's workspaces node stays. Every other child is hidden.
		/// </summary>
		public void EnterPopulateWorkspaceMode(Workspace ws)
		{
			// clear all checkboxes 
			MSTreeView.SetCheckState(this, 0);
			foreach (CUITreeNode node in this.Nodes)
			{
				if (node is CUIMenusNode)
				{
					MSTreeView.SetCheckboxState(node, 1); // CheckState.Indeterminate
					CUIMenusNode opNode = node as CUIMenusNode;
					opNode.EnterPopulateWorkspaceMode(ws);
				}
				else if (node is CUIToolbarsNode)
				{
					MSTreeView.SetCheckboxState(node, 1); // CheckState.Indeterminate
					CUIToolbarsNode opNode = node as CUIToolbarsNode;
					opNode.EnterPopulateWorkspaceMode(ws);
				}
				else if (node is CUIQATToolbarsNode)
				{
					MSTreeView.SetCheckboxState(node, 0);
					CUIQATToolbarsNode opNode = node as CUIQATToolbarsNode;
					opNode.EnterPopulateWorkspaceMode(ws);
				}
				else if (node is CUIPanelsNode)
				{
					MSTreeView.SetCheckboxState(node, 1);// CheckState.Indeterminate
					CUIPanelsNode opNode = node as CUIPanelsNode;
					opNode.EnterPopulateWorkspaceMode(ws);
				}
				else if (node is CUIPartialCUIFilesNode)
				{
					// Remembered so Exit can reinsert the partial-files node where it was.
					mPartialCuiFilesIndex = node.Index;
					MSTreeView.SetCheckboxState(node, 0); // CheckState.Unchecked
					foreach (CUITreeNode partialCui in node.Nodes)
					{
						CUIPartialCUIFileNode partialCuiNode = partialCui as CUIPartialCUIFileNode;
						if (partialCuiNode != null)
						{
							partialCuiNode.EnterPopulateWorkspaceMode(ws);
						}
					}
				}
				else if (node is CUIRootRibbonNode)
				{
					// A lazily loaded ribbon node has no children yet; loading them first lets the
					// loop below find the tabs node.
					if (node.IsLazyLoaded)
					{
						node.exitLazyLoadMode();
					}

					MSTreeView.SetCheckboxState(node, 0); // CheckState.Unchecked
					foreach (CUITreeNode rootRibbonNd in node.Nodes)
					{
						if (rootRibbonNd is CUIRootRibbonTabsNode)
						{
							MSTreeView.SetCheckboxState(rootRibbonNd, 1);
							(rootRibbonNd as CUIRootRibbonTabsNode).EnterPopulateWorkspaceMode(ws);
						}
						else
						{
							// Every ribbon child other than the tabs node is hidden; Exit puts the
							// panels and contextual-tab-state kinds back under the ribbon root.
							mHiddenNodes.Add(rootRibbonNd);
						}
					}
				}
				else if ((node is CUIWorkspacesNode) && (node.CUIFile == Document.MainCuiDoc.CUIFile))
				{
					// Only the main document's workspaces node stays visible; a workspaces node
					// from any other file reaches the else branch and is hidden.
					;
				}
				else
				{
					mHiddenNodes.Add(node);
				}
			}
			// Removal happens after the loop because removing from Nodes while enumerating it
			// would invalidate the enumerator. Each node leaves its own parent (the ribbon's
			// children leave the ribbon node), as ExitPopulateWorkspaceMode puts each back there.
			foreach (CUITreeNode n in mHiddenNodes)
			{
				n.Remove();
			}
		}
		/// <summary>
		/// Undoes EnterPopulateWorkspaceMode. Hidden nodes are re-added and unchecked, then a
		/// second pass clears the checkboxes and calls Exit on each child that took part. Ribbon
		/// panels and contextual tab states go back under the ribbon root, and every other hidden
		/// node is appended to this node.
		/// </summary>
		public void ExitPopulateWorkspaceMode()
		{
			TreeNode savePartialCuisNode = null;
			if (mPartialCuiFilesIndex != -1)
			{
				// LastNode is taken to be the partial-files node. It is detached so that the
				// re-added hidden nodes can be appended, and then reinserted at its recorded
				// index.
				savePartialCuisNode = LastNode;
				savePartialCuisNode.Remove();
			}
			foreach (CUITreeNode node in mHiddenNodes)
			{
				if ((node is CUIRootRibbonPanelsNode) || (node is CUIRibbonContextualTabStatesNode))
				{
					foreach (TreeNode rr in this.Nodes)
					{
						if (rr is CUIRootRibbonNode)
						{
							rr.Nodes.Add(node);
						}
					}
				}
				else
				{
					Nodes.Add(node);
				}

				MSTreeView.SetCheckboxState(node, 0); // CheckState.Unchecked
			}
			// For example, if it was the fifth child (index 4), Insert(4, ...) puts it back as the
			// fifth child, with the re-added nodes after it.
			if (mPartialCuiFilesIndex != -1 && savePartialCuisNode != null)
			{
				Nodes.Insert(mPartialCuiFilesIndex, savePartialCuisNode);
			}

			// Emptied so the next Enter starts with no leftover nodes.
			mHiddenNodes.Clear();
			foreach (CUITreeNode node in Nodes)
			{
				if (node is CUIMenusNode)
				{
					MSTreeView.SetCheckboxState(node, 0);
					CUIMenusNode opNode = node as CUIMenusNode;
					opNode.ExitPopulateWorkspaceMode();
				}
				else if (node is CUIToolbarsNode)
				{
					MSTreeView.SetCheckboxState(node, 0);
					CUIToolbarsNode opNode = node as CUIToolbarsNode;
					opNode.ExitPopulateWorkspaceMode();
				}
				else if (node is CUIQATToolbarsNode)
				{
					MSTreeView.SetCheckboxState(node, 0);
					CUIQATToolbarsNode opNode = node as CUIQATToolbarsNode;
					opNode.ExitPopulateWorkspaceMode();
				}
				else if (node is CUIPanelsNode)
				{
					MSTreeView.SetCheckboxState(node, 0);
					CUIPanelsNode opNode = node as CUIPanelsNode;
					opNode.ExitPopulateWorkspaceMode();
				}
				else if (node is CUIPartialCUIFilesNode)
				{
					MSTreeView.SetCheckboxState(node, 0);
					foreach (CUITreeNode partialCui in node.Nodes)
					{
						CUIPartialCUIFileNode partialCuiNode = partialCui as CUIPartialCUIFileNode;
						if (partialCuiNode != null)
						{
							partialCuiNode.ExitPopulateWorkspaceMode();
						}
					}
				}
				else if (node is CUIRootRibbonNode)
				{
					MSTreeView.SetCheckboxState(node, 0); // CheckState.Unchecked
					foreach (TreeNode rootRibbonNd in node.Nodes)
					{
						if (rootRibbonNd is CUIRootRibbonTabsNode)
						{
							MSTreeView.SetCheckboxState(rootRibbonNd, 0); // CheckState.Unchecked
							(rootRibbonNd as CUIRootRibbonTabsNode).ExitPopulateWorkspaceMode();
							// Only the first tabs node under the ribbon root is taken out of the
							// mode.
							break;
						}
					}
				}
			}
		}
		#endregion
    }

    /// <summary>
    /// Container for the partial file nodes of a customization file; its label comes from the
    /// TV_PartialCUIFiles resource and Tag holds the owning section.
    /// </summary>
    internal class CUIPartialCUIFilesNode : CUIContainerTreeNode
    {
        #region Initialization
        public CUIPartialCUIFilesNode(CustomizationSection cui) : base(cui, null, NodeTypes.PartialCUIFiles, TreeNodeImageIndex.PartialCUIFiles, "TV_PartialCUIFiles", true)
        {
            if (CUIFile == null)
            {
                string menuGroupName = Text;
            }
            else
            {
                string menuGroupName = CUIFile.MenuGroupName;
            }
            Tag = cui;
        }
        #endregion
        #region Drag-and-drop
        /// <summary>
        /// Only partial file nodes may be dropped, and only as children of this node.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[] { 
        new DropPlayloadType(typeof(CUIPartialCUIFileNode), AllowedDropType.Child) };
        /// <summary>
        /// Each entry in nodes is cast to CustomizationSection by the foreach, so every dragged tag
        /// must be a section. When the node that would follow the insertion point is one of the
        /// dragged ones, nothing moves. Otherwise the dragged names are removed from
        /// PartialCuiFiles and inserted in drag order before the next node's file, or at the end
        /// when there is no next node. The children are then rebuilt in the new list order and the
        /// header is marked modified. Example: [A,B,C,D], drag D before B, gives [A,B,C] after
        /// removal, then index of B = 1, giving [A,D,B,C].
        /// </summary>
        internal override System.Windows.Forms.TreeNodeCollection OnReorderingNodes(System.Collections.ArrayList nodes, System.Windows.Forms.TreeNode insertionNode, bool insertAfter)
        {
            // Handle the dragging-up logic
            TreeNode nextNode = CUITreeNode.getInsertionNode(insertionNode, insertAfter);
            if (nextNode == null || (!nodes.Contains(nextNode.Tag)))
            {
                PartialCuiFileCollection cuis = mCUIFile.PartialCuiFiles;
                System.Collections.Specialized.StringCollection cuiNames = new System.Collections.Specialized.StringCollection();
                foreach (CustomizationSection cus in nodes)
                {
                    cuiNames.Add(cus.CUIFileName);
                }
                foreach (string name in cuiNames)
                {
                    cuis.Remove(name);
                }

                CustomizationSection nextCui = nextNode != null ? nextNode.Tag as CustomizationSection : null;
                // The index is looked up after removal, so it refers to the shortened list.
                int index = nextCui != null ? cuis.IndexOf(nextCui.CUIFileName) : cuis.Count;
                foreach (string name in cuiNames)
                {
                    cuis.Insert(index++, name);
                }
                // The children are copied first because removing from Nodes while enumerating it
                // would invalidate the enumerator.
                System.Collections.ArrayList savedPartialCuiFileNodes = new System.Collections.ArrayList();
                foreach (TreeNode partialCui in Nodes)
                {
                    savedPartialCuiFileNodes.Add(partialCui);
                }

                foreach (TreeNode partialCui in savedPartialCuiFileNodes)
                {
                    Nodes.Remove(partialCui);
                }

                foreach (string cui in cuis)
                {
                    foreach (TreeNode partialCui in savedPartialCuiFileNodes)
                    {
                        // Child tags can be either a plain file-name string or a section; both are
                        // matched against the list entry by file name.
                        if ((partialCui.Tag is string) && ((partialCui.Tag as string) == cui) ||
                            (partialCui.Tag is CustomizationSection) && ((partialCui.Tag as CustomizationSection).CUIFileName == cui)
                           )
                        {
                            Nodes.Add(partialCui);
                            break;
                        }
                    }
                }
                savedPartialCuiFileNodes.Clear();

                // Marks the header section modified so the new order is saved with the file.
                mCUIFile.SetHeaderSectionIsModified();
            }

            return Nodes;
        }
        #endregion
        #region Context-Menu
        protected override void addContextMenuItems(ContextMenu cm)
        {
            addEditMenuItem(cm, "CM_Load_Partial", new EventHandler(cm_Load_Click));
        }
        /// <summary>
        /// Hands off to OnOpen of the CustomizeTreeView two parents up; nothing happens when that
        /// control is not one.
        /// </summary>
        private void cm_Load_Click(object sender, EventArgs e)
        {
            CustomizeTreeView ctv = TreeView.Parent.Parent as CustomizeTreeView;
            if (ctv != null)
            {
                ctv.OnOpen();
            }
        }
        #endregion

    }

    //---------------------------------
    // PartialCUIFileNode — an interior tree node
    //---------------------------------
    internal class CUIPartialCUIFileNode : CUIMainCUIFileNode
    {
        #region Initialization
        /// <summary>
        /// Partial file node: it reuses the main file node's label, rename and workspace-mode logic
        /// through the protected base constructor; Tag is set to the section after UpdateLabel has
        /// run.
        /// </summary>
        public CUIPartialCUIFileNode(string file, CustomizationSection cui) :
            base(cui, NodeTypes.PartialCUIFile, TreeNodeImageIndex.PartialCUIFile)
        {
            if (CUIFile == null)
            {
                string menuGroupName = Text;
            }
            else
            {
                string menuGroupName = CUIFile.MenuGroupName;
            }
            Tag = cui;
        }
        #endregion
        #region Drag-and-drop
        /// <summary>
        /// Partial file nodes may be dropped beside each other as siblings; reordering is passed to
        /// parentHandleReordering.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[] { 
        new DropPlayloadType(typeof(CUIPartialCUIFileNode), AllowedDropType.Sibling) };
        internal override System.Windows.Forms.TreeNodeCollection OnReorderingNodes(System.Collections.ArrayList nodes, System.Windows.Forms.TreeNode insertionNode, bool insertAfter)
        {
            return parentHandleReordering(nodes, insertionNode, insertAfter);
        }
        #endregion
        #region Context-Menu
        
        /// <summary>
        /// Every edit entry is enabled only while the parent file is writable. Rename is offered
        /// without delete, and restore and reset follow the CUIFileDoc flags.
        /// </summary>
        protected override void addContextMenuItems(ContextMenu cm)
        {
            bool editEnabled = IsEditEnable;
            string name = Path.GetFileName(CUIFile.CUIFileName).ToUpper();
            addMenuItemEx(cm, string.Format(LocalResources.GetString("CM_UnloadCUIFile"), name), new EventHandler(cm_Unload_Click), editEnabled);
            
            addMenuItem(cm, "CM_Saveas_Partial", new EventHandler(cm_Saveas_Click), editEnabled);
            addMenuItemSeparator(cm);
            addMenuItem(cm, "CM_NewMenu", new EventHandler(cm_NewMenu_Click), editEnabled);
            addMenuItem(cm, "CM_NewToolbar", new EventHandler(cm_NewToolbar_Click), editEnabled);
            addMenuItem(cm, "CM_NewShortcutMenu", new EventHandler(cm_NewShortcutMenu_Click), editEnabled);
            addContextMenuRenameDelete(cm,
                new EventHandler(cm_Rename_Click), null,
                false);
            addMenuItemEx(cm, string.Format(LocalResources.GetString("CM_RestoreBakCUIFile"), name),
                new EventHandler(cm_Restore_Click), CUIFileDoc.CanBeRestored);
            addMenuItemEx(cm, string.Format(LocalResources.GetString("CM_ResetCUIFile"), name),
                new EventHandler(cm_Reset_Click), CUIFileDoc.CanBeReset);
        }
        private void cm_Restore_Click(object sender, EventArgs e)
        {
            handleRestoreReset(false);
        }
        private void cm_Reset_Click(object sender, EventArgs e)
        {
            handleRestoreReset(true);
        }
        /// <summary>
        /// Same confirmation and restore as the main node. After repopulating, it expands the last
        /// child of the tree's first root node and, under it, the partial file node with the same
        /// document. For example, with 6 children under the root, Nodes[5] is expanded.
        /// </summary>
        private void handleRestoreReset(bool reset)
        {
            System.Collections.Generic.Dictionary<string, string> cinfo = new System.Collections.Generic.Dictionary<string, string>();
            cinfo.Add("PathAndCUIxFileName", CUIFile.CUIFileName);

            string td = (reset) ? Autodesk.AutoCAD.Internal.QuadatorTaskDialogs.CUIReset : Autodesk.AutoCAD.Internal.QuadatorTaskDialogs.CUIRestoreBackup;
            TaskDialog ctd = TaskDialog.CreateFromFile(QuadatorTaskDialogs.Source(), td, cinfo);
            int Yes = 1001;
            if (ctd.Show(MainForm.mainTab.Handle) != Yes)
                return;

            CUIFileDoc.RestoreBackup(reset);
            CustomizeTreeView ctv = TreeView.Parent.Parent as CustomizeTreeView;
            ctv.OnRepopulateKeepCurrent();
            TreeNode node = ctv.TreeViewControl.TreeView.Nodes[0].Nodes[ctv.TreeViewControl.TreeView.Nodes[0].Nodes.Count - 1];
            node.Expand();
            foreach (TreeNode child in node.Nodes)
            {
                CUIPartialCUIFileNode n = child as CUIPartialCUIFileNode;
                if (n != null && n.CUIFileDoc == this.CUIFileDoc)
                {
                    n.Expand();
                }
            }
            ctv.TreeViewControl.Select();
        }

        /// <summary>
        /// Editability follows the parent file's read-only flag, not this partial file's own.
        /// </summary>
        protected override bool IsEditEnable
        {
            get
            {
                CustomizationSection cui = CUIParent.CUIFile;
                return (!cui.ReadOnly);
            }
        }
        /// <summary>
        /// ctv is read before Remove because a removed node no longer belongs to a TreeView. The
        /// parent is selected before removal so the selection does not rest on a detached node.
        /// </summary>
        private void cm_Unload_Click(object sender, EventArgs e)
        {
            CustomizeTreeView ctv = TreeView.Parent.Parent as CustomizeTreeView;
            CUIParent.CUIFile.RemovePartialMenu(CUIFile);
            
            // file was loaded before but not dirty
            CustomizationSection cus = Tag as CustomizationSection;
            Document.RemovePartialFile(cus.CUIFileName);

            MSTreeView.SelectedNode = Parent;
            Remove();

            // When the navigation combo has no selected row, there is no command list to refresh.
            DataRowView dr = (ctv.TheFileNavList as ComboBox).SelectedItem as DataRowView;
            if (dr == null)
                return;
            string current = dr.Row.ItemArray[0] as string;
            // Only the all-files view lists commands from every partial file, so only it is
            // rebuilt after an unload.
            if (current == LocalResources.GetString("DLG_AllCustomizationFiles"))
            {
                MainForm mf = MainForm.mainTab;
                mf.PopulateCustomizeTabCommandListForAllPartialCuis();
            }
        }
        /// <summary>
        /// The old name is kept because saving changes CUIFileName. Only after a successful save is
        /// the parent's partial entry renamed from the old name to the new one and the MRU list
        /// updated.
        /// </summary>
        private void cm_Saveas_Click(object sender, EventArgs e)
        {
            string oldName = CUIFile.CUIFileName;

            Document doc = Document.GetPartialDocument(oldName);
            if (doc != null && (MainForm.SaveDocumentAs(doc)))
            {
                CUIParent.CUIFile.ReplacePartialMenuName(CUIFile.CUIFileName, oldName);
                CustomizeTreeView ctv = TreeView.Parent.Parent as CustomizeTreeView;
                ctv.updateMRU();
            }
        }
        private void cm_NewShortcutMenu_Click(object sender, EventArgs e)
        {
            // true asks OnNewMenu for a shortcut menu rather than a pull-down menu.
            OnNewMenu(true);
        }
        #endregion

    }

    // ---------------------------------------------------
    // UnresolvedCUIFileNode — unresolved partial CUI file
    // ---------------------------------------------------
    internal class CUIUnresolvedCUIFileNode : CUIItemTreeNode
    {
        #region Initialization
        /// <summary>
        /// Both the tag and the file are the unresolved section itself; the label gets the
        /// unresolved suffix in UpdateLabel.
        /// </summary>
        internal CUIUnresolvedCUIFileNode(CustomizationSection cui) : base(cui, cui, NodeTypes.UnresolvedCUIFile, TreeNodeImageIndex.PartialCUIFile, cui.MenuGroupName, false)
        {
            UpdateLabel();
        }
        #endregion

        #region Display
        internal override void UpdateLabel()
        {
            Text = mCUIFile.MenuGroupName + " (" + LocalResources.GetString("WS_TREE_Unresolved_Node_1") + ")";
        }
        #endregion
        #region Context-Menu
        /// <summary>
        /// Edits are allowed only while the section's ParentCUI is writable.
        /// </summary>
        protected override bool IsEditEnable
        {
            get
            {
                CustomizationSection cui = mCUIFile.ParentCUI;
                return (!cui.ReadOnly);
            }
        }

        protected override void addContextMenuItems(ContextMenu cm)
        {
            bool editEnabled = IsEditEnable;

            string name = Path.GetFileName(CUIFile.CUIFileName).ToUpper();
            addMenuItemEx(cm, string.Format(LocalResources.GetString("CM_UnloadCUIFile"), name), new EventHandler(cm_Unload_Click), editEnabled);
            addMenuItem(cm, "CM_Browse", new EventHandler(cm_Browse_Click), editEnabled);
        }
        /// <summary>
        /// Drops the file from the parent's partial list and from Document, and selects the parent
        /// before removing this node; unlike a loaded partial file, no command list is refreshed.
        /// </summary>
        private void cm_Unload_Click(object sender, EventArgs e)// sender is a MenuItem
        {
            CUIParent.CUIFile.RemovePartialMenu(CUIFile);
            
            // file was loaded before but not dirty
            CustomizationSection cus = Tag as CustomizationSection;
            string cuiFile = cus.CUIFileName;
            Document.RemovePartialFile(cuiFile);

            MSTreeView.SelectedNode = Parent;
            Remove();
        }
        
        
        /// <summary>
        /// Nothing happens unless OnReopen returns a document. When the chosen file's base name
        /// differs from this one in a case-insensitive comparison, the old entry is dropped from
        /// the parent's list and this node is removed. The tree is then repopulated, and the node
        /// tagged with the resolved file is selected and expanded.
        /// </summary>
        private void cm_Browse_Click(object sender, EventArgs e)// sender is a MenuItem
        {
            CustomizeTreeView ctv = TreeView.Parent.Parent as CustomizeTreeView;
            if (ctv == null)
            {
                return;
            }
            Document resolved = ctv.OnReopen();
            if (resolved != null)
            {
                // Kept in a local before this node may be removed from the tree.
                MultiSelectTreeview multiView = MSTreeView;
                if (!(Util.IsEqualNoCase(CUIFile.CUIFileBaseName, resolved.CUIFile.CUIFileBaseName)))
                {
                    CUIParent.CUIFile.RemovePartialMenu(CUIFile.CUIFileName, null);
                    Remove();
                }
                ctv.OnRepopulate();
                TreeNode resolvedNode = multiView.FindTreeNodeTag(resolved.CUIFile);
                if (resolvedNode != null)
                {
                    multiView.SelectedNode = resolvedNode;
                    resolvedNode.Expand();
                }

            }
        }
        #endregion
    }
}
