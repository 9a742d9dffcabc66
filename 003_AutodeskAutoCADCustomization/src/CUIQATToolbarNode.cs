/*
 * Shows one quick access toolbar as a tree node whose children are nodes for the toolbar's ribbon
 * items. The constructor subscribes to the toolbar's Modified event, and the handler rebuilds the
 * children while reusing existing nodes by tag. commandListDrop inserts an item and fires that
 * event, then looks up the item's node. EnterPopulateWorkspaceMode moves the children into
 * mHiddenButtons and sets a check state; ExitPopulateWorkspaceMode must follow to put them back.
 * The drag-over checks reject toolbar controls, and ribbon controls that
 * RibbonControlAllowedInToolbar refuses, before any drop or clone reaches toolbar.RibbonItems.
 */
using System;
using System.Collections;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
    class CUIQATToolbarNode : CUIContainerTreeNode
    {
        /// <summary>
        /// Holds the child nodes taken out of the tree while in workspace mode.
        /// ExitPopulateWorkspaceMode re-adds them in the same order and then empties the list.
        /// </summary>
        private System.Collections.ArrayList mHiddenButtons = new System.Collections.ArrayList();

        public CUIQATToolbarNode(QuickAccessToolbar toolbar, CustomizationSection cuiFile):
        base(cuiFile, toolbar, NodeTypes.ToolBar, TreeNodeImageIndex.QuickAccessToolbar, toolbar.Name, false)
        {
            // Toolbar_Modified rebuilds the child nodes, so changes made to the toolbar elsewhere
            // appear under this node.
            QATToolbar.Modified += new EventHandler(Toolbar_Modified);
        }

        #region Properties

        internal QuickAccessToolbar QATToolbar
        {
            get
            {
                // The as cast gives null when Tag holds anything other than a QuickAccessToolbar.
                // UpdateLabel dereferences this property without a check, so it relies on the tag
                // being the toolbar.
                return Tag as QuickAccessToolbar;
            }
        }

        #endregion

        #region Workspace Methods

        public void EnterPopulateWorkspaceMode(Workspace ws)
        {
            // The children are copied before Nodes.Clear so that they can be restored later. A
            // second call without an exit finds Nodes already empty and adds nothing.
            foreach( TreeNode node in this.Nodes )
            {
                this.mHiddenButtons.Add( node );
            }

            this.Nodes.Clear();

            SetCustomizeWorkspaceModeCheckState( ws );
        }

        public void SetCustomizeWorkspaceModeCheckState(Workspace ws)
        {
            // The state starts at 1 and becomes 2 only when the workspace names this toolbar as
            // its quick access toolbar. Both the menu group name of this file and the element ID
            // must match. A null workspace, or one with no quick access toolbar, keeps 1.
            int check = 1;
            if (ws != null
                && ws.WorkspaceQuickAccessToolbar != null
                && ws.WorkspaceQuickAccessToolbar.MenuGroup == mCUIFile.MenuGroupName
                && ws.WorkspaceQuickAccessToolbar.ToolbarId == QATToolbar.ElementID)
            {
                check = 2;
            }
            MSTreeView.SetCheckState(this, check, true);
        }

        public void ExitPopulateWorkspaceMode()
        {
            foreach( TreeNode node in this.mHiddenButtons )
            {
                this.Nodes.Add( node );
            }

            this.mHiddenButtons.Clear();

            // The checkbox state is reset to 0 only after the hidden children are back in Nodes.
            MSTreeView.SetCheckboxState(this, 0);
        }
        #endregion
		#region Override Base members

        protected override bool OnDeleteElement()
        {
			// Deletion works only when the parent node's tag is a collection that contains this
			// toolbar. Otherwise it returns false and changes nothing.
			QuickAccessToolbarCollection tbs = this.Parent.Tag as QuickAccessToolbarCollection;
			QuickAccessToolbar tb = QATToolbar;
			if ( tbs != null && tbs.Contains(tb) )
			{
                // Workspace references are removed first, so that no workspace is left pointing at
                // a toolbar that has just been taken out of the collection.
                this.removeFromWorkspaces( tb );

                tbs.Remove( tb );
                return true;
			}
			return false;
		}
        /// <summary>
        /// Restrict certain control types from being added to the Tree view here
        /// </summary>
        /// <param name="e"></param>
        internal override void OnDragOver(DragEventArgs e)
        {
            // The base class decides first. If it has already refused the drop, the payload is not
            // scanned.
            base.OnDragOver(e);
            if (e.Effect == DragDropEffects.None)
            {
                return;
            }
            // When the drag data is not a DragDropNodes payload, ddn is null and the effect chosen
            // by the base class stands.
            MultiSelectTreeview.DragDropNodes ddn = e.Data.GetData(typeof(MultiSelectTreeview.DragDropNodes)) as MultiSelectTreeview.DragDropNodes;
            if ( ddn != null )
            {
                foreach ( TreeNode node in ddn.TreeNodes )
                {
                    // Nodes with a null tag or a tag that is not a RibbonItem are ignored. A
                    // single disallowed ribbon item refuses the whole drop.
                    RibbonItem ribbonNode = (node == null) || (node.Tag == null) ? null : node.Tag as RibbonItem;
                    if ( (ribbonNode != null) && !RibbonControlAllowedInToolbar( ribbonNode.Id ) )
                    {
                        e.Effect = DragDropEffects.None;
                        break;
                    }
                }
            }
        }
        internal override void OnCommandListDragOver(CommandList cmdList, ref DragDropEffects effect)
        {
            // A null or empty command list, or a read-only file, is refused outright.
            if ( cmdList == null || this.mCUIFile.ReadOnly || cmdList.Count < 1 )
            {
                effect = DragDropEffects.None;
                return;
            }
            // Any toolbar control, or any ribbon control that is not allowed, refuses the whole
            // list. If neither occurs, the effect passed in by the caller is left as it was.
            foreach (CommandListEntry cle in cmdList)
            {
                // Don't allow Toolbar controls.
                if ( cle.IsToolbarControl )
                {
                    effect = DragDropEffects.None;
                    break;
                }
                // Don't allow Ribbon controls that are not allowed in a toolbar.
                if ( cle.IsRibbonControl && !RibbonControlAllowedInToolbar( cle.Uid ) )
                {
                    effect = DragDropEffects.None;
                    break;
                }
            }
        }

        private static bool RibbonControlAllowedInToolbar( string uid )
        {
            // A uid that resolves to no ribbon control is allowed, so the method returns true.
            // RibbonCommandButton instances are always refused. Every other control follows its
            // AllowInToolBar flag.
            Autodesk.Windows.RibbonItem ribItem = Autodesk.AutoCAD.Internal.Windows.RibbonContent.GetRibbonControl( uid );
            if ( ribItem != null )
            {
                if ( ribItem is Autodesk.AutoCAD.Ribbon.RibbonCommandButton )
                {
                    return false;
                }
                else
                {
                    return ribItem.AllowInToolBar;
                }
            }
            return true;
        }
        internal override bool IsPasteAllowed()
        {
            // Paste is refused as soon as any copied entry is a CUIQATToolbarNode. Otherwise the
            // base class decides.
            foreach (object nodeTag in MainForm.mainTab.mCopiedItems)
            {
                if (nodeTag is CUIQATToolbarNode)
                {
                    return false;
                }
            }
			return base.IsPasteAllowed();
        }
        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
		{
			return toolbarClone( mCUIFile, QATToolbar, sourceNode, nodeOver, noMode, ref mAction, ref cAction );
        }
        internal static object toolbarClone(CustomizationSection cui, QuickAccessToolbar toolbar, CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
		{
			RibbonItem lastItemDragged;
            // Only CUIRibbonItemNode sources are cloned; any other source returns null. The clone
            // is placed relative to the insertion tag, which is null when nodeOver's tag is not a
            // RibbonItem.
            CUIRibbonItemNode ribbonNode = sourceNode as CUIRibbonItemNode;
            if ( ribbonNode != null )
            {
				RibbonItem ri = getInsertionNodeTag(nodeOver, (noMode != MultiSelectTreeview.NodeOverMode.Top)) as RibbonItem;
				lastItemDragged = ribbonNode.Item;
                CustomizationElement clone = toolbar.RibbonItems.Clone(lastItemDragged, ri);
				return clone;
            }
			return null;
        }

        internal static TreeNode commandListDrop(CustomizationSection cui, QuickAccessToolbar tb, TreeNode tbNode, CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
        {
            // When there is neither an insertion node nor an insertion tag, the toolbar's first
            // child tag becomes the anchor.
            object insertionTag = getInsertionNodeTag(insertionNode, (noMode != MultiSelectTreeview.NodeOverMode.Top));
            if ((insertionTag == null) && (insertionNode == null))
            {
                insertionTag = getFirstNodeTag(tbNode);
            }

            RibbonItem rbtn = null;
            // On the ribbon-control path, the method returns null without touching the toolbar if
            // the control is not allowed or cannot be resolved. The text prefers the display name
            // and falls back to the command name.
            if ( cle.IsRibbonControl )
            {
                if ( ! RibbonControlAllowedInToolbar( cle.Uid ) )
                {
                    return null;
                }   
                rbtn = CUIRibbonContainerTreeNode.GetRibbonControl( tb, cle.Uid );
                if ( rbtn == null )
                {
                    return null;
                }
				rbtn.Text = cle.CommandDisplayName == null ? cle.CommandName : cle.CommandDisplayName;
				rbtn.Id = cle.Uid;
            }
            else
            {
                // On the macro path, the command's macro is cloned into this file and wrapped in a
                // new RibbonCommandButton that copies the macro and takes its name.
                MenuMacro mm = cloneMenuMacro(cui, cle.MenuMacro);
                if (mm == null)
                {
                    return null;
                }
                RibbonCommandButton rcb = new RibbonCommandButton(tb);
                rcb.CopyFrom(mm.macro);
                rcb.Text = mm.macro.Name;
                rbtn = rcb;
            }

            if ( rbtn == null )
            {
                return null;
            }
            // IndexOf gives -1 for a null or unknown tag, and the item is then appended. For
            // example, with items [A,B,C] and tag B, i is 1 and Insert gives [A,new,B,C].
            int i = tb.RibbonItems.IndexOf(insertionTag as RibbonItem);
			if ( i > -1 && i < tb.RibbonItems.Count )
			{
				tb.RibbonItems.Insert(i,rbtn);
			}
			else
			{
				tb.RibbonItems.Add(rbtn);
			}
			// The item gets this toolbar as its parent, the toolbar is marked modified, and the
			// Modified event is fired, in that order.
			rbtn.Parent = tb;
			tb.SetIsModified();
			tb.FireModifiedEvent();
			MultiSelectTreeview mstv = tbNode.TreeView as MultiSelectTreeview;
			// The node is searched for only among tbNode's children. It is found only if a node
			// for rbtn exists there by this point.
			return mstv.FindTreeNodeTag( rbtn, tbNode.Nodes );

        }

        internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
        {
            // In Middle mode, the last child is the insertion node. In other modes a null node is
            // passed, and commandListDrop then falls back to the first child's tag when no tag
            // results.
            return commandListDrop(mCUIFile, QATToolbar, this, cle, 
                (MultiSelectTreeview.NodeOverMode.Middle == noMode) ? getLastNode(this) : null, 
                noMode, macroAction);
        }
		#endregion
		internal override TreeNodeCollection OnReorderingNodes( System.Collections.ArrayList nodes, TreeNode insertionNode, bool insertAfter )
		{
			// When the drop target is another quick access toolbar node, whole toolbars are being
			// reordered and the parent handles it. Otherwise the items are reordered within this
			// toolbar's RibbonItems.
			if (insertionNode.GetType() == this.GetType())
			{
				return parentHandleReordering(nodes, insertionNode, insertAfter);
			}
			QuickAccessToolbar toolbar = this.Tag as QuickAccessToolbar;
			return reOrderingNodes( toolbar.RibbonItems, nodes, insertionNode, insertAfter );
		}

		internal override void PopulateChildNodes()
		{
			populateQATToolbarItems(QATToolbar, mCUIFile, this, false);
		}
		/// <summary>
		/// With reuseNode set, the existing children are indexed by tag and cleared. Each ribbon
		/// item then reuses its old node or gets a new one: a separator node for a RibbonSeparator,
		/// otherwise CUIRibbonItemNode.Create. Every node that is added then populates its own
		/// children.
		/// </summary>
		internal static void populateQATToolbarItems(QuickAccessToolbar tb, CustomizationSection cui, CUITreeNode parent, bool reuseNode)
		{
			if ( tb == null )
			{
				return;
			}
			Hashtable nodeDataTable = null;
			if ( reuseNode )
			{
				nodeDataTable = new Hashtable();
				foreach ( CUITreeNode node in parent.Nodes )
				{
					// Hashtable rejects null keys, so every child must have a non-null tag here.
					// When several children share a tag, only the first is kept for reuse.
					if ( ! nodeDataTable.ContainsKey(node.Tag) )
					{
						nodeDataTable.Add(node.Tag, node);
					}
				}
				parent.Nodes.Clear();
			}
			foreach ( Object tbItemTag in tb.RibbonItems )
			{
				RibbonItem rbItem = tbItemTag as RibbonItem;
				CUITreeNode rbItemNode = null;
				if ( reuseNode && (nodeDataTable != null) && nodeDataTable.Contains(tbItemTag) )
				{
					rbItemNode = nodeDataTable[tbItemTag] as CUITreeNode;
				}
				if ( rbItemNode == null )
				{
					// Entries that are not RibbonItems and have no reusable node are skipped.
					if ( rbItem == null )
					{
						continue;
					}
					else if ( rbItem is RibbonSeparator )
                	{
						rbItemNode = new CUIRibbonItemSeparatorNode(rbItem as RibbonSeparator, cui);
					}
					else
					{
						rbItemNode = CUIRibbonItemNode.Create(cui, rbItem);
					}
				}
				// A null result from CUIRibbonItemNode.Create leaves that item without a node.
				if ( rbItemNode != null )
				{
                	parent.Nodes.Add(rbItemNode);
					// Reused nodes are repopulated here as well as new ones.
					rbItemNode.PopulateChildNodes();
				}
			}
		}
		/// <summary>
		/// If the tag is not a quick access toolbar, the rename does nothing.
		/// </summary>
		protected override void setNewName(string name)
        {
            if (QATToolbar != null)
            {
                QATToolbar.Name = name;
            }
        }
        internal override void UpdateLabel()
        {
            // Newlines in the name become spaces, so the label stays on one line.
            Text = Util.ReplaceNewLineWithSpace(QATToolbar.Name);
        }

        #region Context Menu
        protected override void addContextMenuItems(System.Windows.Forms.ContextMenu cm)
        {
			// The separator and new-dropdown entries act on this toolbar's items; the other
			// entries act on the toolbar itself.
			this.addEditMenuItem(cm, "CM_InsertSeparator", new System.EventHandler(this.appendToolbarItemSeparator));
			this.addMenuItemSeparator( cm );
			this.addEditMenuItem( cm, "CM_New_QuickAccessToolbar", new System.EventHandler(this.cm_NewQATToolbar_Click ) );
            this.addEditMenuItem(cm, "CM_NewDropdown", new System.EventHandler(this.appendQATToolbarNewFlyout));
			this.addContextMenuRenameDelete( cm, new System.EventHandler( this.cm_Rename_Click ), new System.EventHandler( this.cm_Remove_Click ), false );
            this.addContextMenuDuplicateCopyPaste(cm);
		}
		private void appendToolbarItemSeparator( object sender, System.EventArgs e)
        {
			// The last child is passed as the anchor. LastNode is null when the toolbar has no
			// items.
			this.addQATToolbarItemSeparator(this,LastNode);
        }
        #endregion

		/// <summary>
		/// A new ToolbarButton could have been added to this Toolbar.
		/// So the child nodes of the ToolbarNode are refreshed.
		/// </summary>
		private void Toolbar_Modified(object sender, EventArgs e)
		{
			// This uses populateToolbarItems with reuse on. Unlike populateQATToolbarItems, it
			// does not call PopulateChildNodes on the nodes it adds, so reused nodes keep the
			// children they already had.
			populateToolbarItems(QATToolbar, mCUIFile, this, true);
		}
		/// <summary>
		/// Maps the items to nodes the same way as populateQATToolbarItems, but skips populating
		/// each added node's children.
		/// </summary>
		internal static void populateToolbarItems(QuickAccessToolbar tb, CustomizationSection cui, CUITreeNode parent, bool reuseNode)
		{
			if ( tb == null )
			{
				return;
			}
			Hashtable nodeDataTable = null;
			if ( reuseNode )
			{
				nodeDataTable = new Hashtable();
				foreach ( CUITreeNode node in parent.Nodes )
				{
					if ( ! nodeDataTable.ContainsKey(node.Tag) )
					{
						nodeDataTable.Add(node.Tag, node);
					}
				}
				parent.Nodes.Clear();
			}
			foreach ( Object tbItemTag in tb.RibbonItems )
			{
				RibbonItem rbItem = tbItemTag as RibbonItem;
				CUITreeNode rbItemNode = null;
				if ( reuseNode && (nodeDataTable != null) && nodeDataTable.Contains(tbItemTag) )
				{
					rbItemNode = nodeDataTable[tbItemTag] as CUITreeNode;
				}
				if ( rbItemNode == null )
				{
					if ( rbItem == null )
					{
						continue;
					}
					else if ( rbItem is RibbonSeparator )
                	{
						rbItemNode = new CUIRibbonItemSeparatorNode(rbItem as RibbonSeparator, cui);
					}
					else
					{
						rbItemNode = CUIRibbonItemNode.Create(cui, rbItem);
					}
				}
				if ( rbItemNode != null )
				{
                	parent.Nodes.Add(rbItemNode);
				}
			}
		}
		/// <summary>
		/// Ribbon item node types may only be dropped as children of this node. Another quick
		/// access toolbar node may only be dropped as a sibling.
		/// </summary>
		public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
        {
            new DropPlayloadType(typeof(CUIRibbonCommandButtonNode),AllowedDropType.Child),
            new DropPlayloadType(typeof(CUIRibbonSplitButtonNode),AllowedDropType.Child),
            new DropPlayloadType(typeof(CUIRibbonButtonNode),AllowedDropType.Child),
            new DropPlayloadType(typeof(CUIRibbonControlNode),AllowedDropType.Child),
            new DropPlayloadType(typeof(CUIRibbonItemSeparatorNode),AllowedDropType.Child),
			new DropPlayloadType(typeof(CUIQATToolbarNode), AllowedDropType.Sibling)
        };
    }
}
