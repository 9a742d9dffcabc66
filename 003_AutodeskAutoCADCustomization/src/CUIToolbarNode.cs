/*
 * Shows a classic toolbar as a tree node whose children stand for its buttons, separators,
 * controls and flyouts. The constructor subscribes to the toolbar's Modified event, and the
 * handler rebuilds the children while reusing nodes by tag. Workspace mode hides the children in
 * mHiddenButtons until ExitPopulateWorkspaceMode restores them. Command drops build a
 * ToolbarButton or ToolbarControl from the toolbar and an index, then look up the matching node.
 * Flyouts are expanded recursively unless IsCircularReference finds their toolbar already on the
 * path to the root, and the result is recorded in IsCircular.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using Autodesk.AutoCAD.Windows.ToolPalette;
using System.Collections.Generic;

namespace Autodesk.AutoCAD.Customization
{
    class CUIToolbarNode : CUIAbstractToolbarNode
    {
        public CUIToolbarNode( Toolbar toolbar, CustomizationSection cuiFile ):
        base(cuiFile,toolbar, NodeTypes.ToolBar, TreeNodeImageIndex.ToolBarOrFlyout,toolbar.Name, false)
        {
            Toolbar.Modified += new EventHandler(Toolbar_Modified);
        }

        /// <summary>
        /// Holds the child nodes removed during workspace mode, in their original order, until the
        /// exit call restores them and clears the list.
        /// </summary>
        private System.Collections.ArrayList mHiddenButtons = new System.Collections.ArrayList();

        #region Properties

        internal Toolbar Toolbar
        {
            get
            {
                return Tag as Toolbar;
            }
        }

        #endregion
        #region Workspace Methods

        public void EnterPopulateWorkspaceMode(Workspace ws)
        {
            foreach( TreeNode node in this.Nodes )
            {
                this.mHiddenButtons.Add( node );
            }

            this.Nodes.Clear();
            // ws is dereferenced here, so it must not be null. The check state is set to 2 only
            // for a displayed entry that matches by menu group and element ID. If no entry
            // matches, the state is left unchanged.
            foreach (WorkspaceToolbar tb in ws.WorkspaceToolbars)
            {
                if ((tb.MenuGroup == mCUIFile.MenuGroupName)
                    && (tb.ToolbarId == Toolbar.ElementID)
                    && (tb.Display == 1))
                {
                    MSTreeView.SetCheckState(this,2, true);
                }
            }
        }

        public void ExitPopulateWorkspaceMode()
        {
            foreach( TreeNode node in this.mHiddenButtons )
            {
                this.Nodes.Add( node );
            }

            this.mHiddenButtons.Clear();

            MSTreeView.SetCheckboxState(this, 0);
        }
        #endregion

        #region Overriden Methods
        protected override bool OnDeleteElement()
        {
            // Deletion works only when the parent's tag is a collection that contains this
            // toolbar. Workspace references are removed before the toolbar is taken out of the
            // collection.
            ToolbarCollection tbs = this.Parent.Tag as ToolbarCollection;
            Toolbar tb = Tag as Toolbar;
            if ( tbs != null && tbs.Contains(tb))
            {
                this.removeFromWorkspaces(tb);

                tbs.Remove(tb);
                return true;
            }
            return false;
        }

        protected override void setNewName(string name)
        {
            if (Toolbar != null)
            {
                Toolbar.Name = name;
            }
        }

        /// <summary>
        /// The comparison ignores case, so "Draw" matches an existing "DRAW". The parent's tag must
        /// be a ToolbarCollection.
        /// </summary>
        protected override bool itemExist(string name)
        {
            ToolbarCollection tbs = this.Parent.Tag as ToolbarCollection;
            foreach (Toolbar tb in tbs)
            {
                if (String.Compare(tb.Name, name, true) == 0)
                {
                    return true;
                }
            }
            return false;
        }

        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            return toolbarClone(mCUIFile, Toolbar, sourceNode, nodeOver, noMode, ref mAction, ref cAction);
        }
        internal static object toolbarClone(CustomizationSection cui, Toolbar toolbar, CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            CUIToolbarFlyoutNode flyNode = sourceNode as CUIToolbarFlyoutNode;
            CUIToolbarItemNode tbNode = sourceNode as CUIToolbarItemNode;
            CUIToolbarNode toolbarNode = sourceNode as CUIToolbarNode;
            CUIMenuNode mnNode = sourceNode as CUIMenuNode;
            ToolbarItemBase insertionTag = CUITreeNode.getInsertionNodeTag(nodeOver, (noMode != MultiSelectTreeview.NodeOverMode.Top)) as ToolbarItemBase;
            CustomizationSection cuiFile = sourceNode.CUIFile;
            CustomizationElement clone = null;
            // The source node's type decides the branch. Flyouts and toolbar items are cloned into
            // ToolbarItems relative to the insertion tag.
            if (flyNode != null)
            {
                ToolbarFlyout flyout = flyNode.Tag as ToolbarFlyout;
                clone = toolbar.ToolbarItems.Clone(flyout, insertionTag);
            }
            else if (tbNode != null)
            {
                clone = toolbar.ToolbarItems.Clone(tbNode.Tag as ToolbarItemBase, insertionTag);
            }
            else if (toolbarNode != null)
            {
                // A toolbar dropped here becomes a flyout that refers to it by name, description,
                // menu group and first alias. It needs at least one alias. i is -1 when the anchor
                // is not found.
                int i = toolbar.ToolbarItems.IndexOf(insertionTag);
                Toolbar srctb = toolbarNode.Tag as Toolbar;
                clone = new ToolbarFlyout(srctb.Name, srctb.Description,
                    srctb.CustomizationSection.MenuGroupName, srctb.Aliases[0], toolbar, i);
            }
            else if (mnNode != null)
            {
                // A pull-down menu is first cloned into a new toolbar in the same toolbar
                // collection, and a flyout is then made to refer to it. If the clone fails, the
                // method returns null before anything is marked modified.
                int i = toolbar.ToolbarItems.IndexOf(insertionTag);
                PopMenu srcPM = mnNode.Tag as PopMenu;
                if (srcPM != null)
                {
                    // need clone of the pull-down menu
                    Toolbar newToolbar = toolbar.Parent.Toolbars.Clone(
                        srcPM, insertionTag, ref cAction) as Toolbar;
                    if (newToolbar == null)
                    {
						return null;
					}				
					clone = new ToolbarFlyout(newToolbar.Name, newToolbar.Description,
						newToolbar.CustomizationSection.MenuGroupName, newToolbar.Aliases[0], toolbar, i);

					CUIToolbarNode toolbarNewNode = new CUIToolbarNode(newToolbar, newToolbar.CustomizationSection);
					// The new toolbar's node is appended after the last child of the toolbars
					// collection node, then populated and collapsed. Nothing is added if that node
					// is not found.
					CUITreeNode parentNode = (CUITreeNode)sourceNode.MSTreeView.FindTreeNodeTag(newToolbar.CustomizationSection.MenuGroup.Toolbars);
					if (parentNode != null) {
						TreeNodeCollection nodes = parentNode.Nodes;
						insertAfterNode(nodes, toolbarNewNode, nodes.Count == 0 ? null : nodes[nodes.Count - 1]);
						toolbarNewNode.rePopulateChildNodes();
						toolbarNewNode.Collapse();
					}
				}
			}
			// The file is marked modified and the Modified event is fired on every path that
			// reaches this point, even when clone is null because the source type matched no
			// branch.
			sourceNode.CUIFile.SetIsModified();
			toolbar.FireModifiedEvent();
			return clone;
		}
        internal static TreeNode commandListDrop(CustomizationSection cui, Toolbar tb, TreeNode tbNode, CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
		{
            // When there is neither an insertion node nor an insertion tag, the toolbar's first
            // child tag becomes the anchor.
            object insertionTag = CUITreeNode.getInsertionNodeTag(insertionNode, (noMode != MultiSelectTreeview.NodeOverMode.Top));
            if ((insertionTag == null) && (insertionNode == null))
            {
                insertionTag = CUITreeNode.getFirstNodeTag(tbNode);
            }

            MultiSelectTreeview mstv = tbNode.TreeView as MultiSelectTreeview;
            // Dashboard and ribbon controls cannot go onto a classic toolbar.
            if (cle.IsDashboardControl || cle.IsRibbonControl)
            {
                return null;
            }
            if (cle.IsToolbarControl)
            {
                ControlType ctlType;
                try
                {
                    // The uid must be a ControlType member name in exact case. Enum.Parse also
                    // accepts numeric strings. Anything else throws ArgumentException, and the
                    // method then returns null.
                    ctlType = (ControlType)Enum.Parse(typeof(ControlType), cle.Uid, false);
                }
                catch (ArgumentException)
                {
                    return null;
                }
                int i = tb.ToolbarItems.IndexOf(insertionTag as ToolbarItemBase);
                ToolbarControl ctrl = new ToolbarControl(ctlType, tb, i);
                
                // The control is created with the toolbar and the index but is not inserted here.
                // Its node is found only if one exists under tbNode by then.
                TreeNode tn = mstv.FindTreeNodeTag(ctrl, tbNode.Nodes);
                return tn;
            }
            // Other commands have their macro cloned into this file. A button is then built from
            // the clone's element ID at the anchor's index.
            MenuMacro mm = cloneMenuMacro(cui, cle.MenuMacro);
            if (mm == null)
            {
                return null;
            }
            int j = tb.ToolbarItems.IndexOf(insertionTag as ToolbarItemBase);
            ToolbarButton tbi = new ToolbarButton(mm.ElementID, null, tb, j);
            
            TreeNode tn1 =  mstv.FindTreeNodeTag(tbi, tbNode.Nodes);
            return tn1;
           
		}
        internal override TreeNode OnCommandListDrop(CommandListEntry cle, TreeNode insertionNode, MultiSelectTreeview.NodeOverMode noMode, MacroCloneAction macroAction)
		{

			// In Middle mode, the last child is the insertion node; otherwise null is passed and
			// the first-child fallback in commandListDrop applies.
			return commandListDrop(mCUIFile, Toolbar, this, cle, 
                (MultiSelectTreeview.NodeOverMode.Middle == noMode) ? getLastNode(this) : null, 
                noMode, macroAction);
        }

        internal override TreeNodeCollection OnReorderingNodes(System.Collections.ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            // A drop onto another toolbar node reorders whole toolbars, which the parent handles.
            // Otherwise the items are reordered within ToolbarItems.
            if (insertionNode.GetType() == this.GetType())
            {
                return parentHandleReordering(nodes, insertionNode, insertAfter);
            }
            Toolbar tb = this.Tag as Toolbar;
            return reOrderingNodes(tb.ToolbarItems, nodes, insertionNode, insertAfter);
        }

        #endregion

        #region Child Nodes Processing

        internal override void PopulateChildNodes()
        {
            populateToolbarItems(this.Toolbar, mCUIFile, this, false);
        }

        /// <summary>
        /// Walks up through the toolbar and flyout ancestors and returns true when any of them has
        /// the same Toolbar as fly. The walk stops with false at a null node or at a node of any
        /// other type. For example, if toolbar A holds a flyout whose Toolbar is A, the parent node
        /// is A's node, so the result is true.
        /// </summary>
        internal static bool IsCircularReference(CUIToolbarFlyoutNode fly, CUITreeNode tbItemNode)
        {
            if (tbItemNode == null)
            {
                return false;
            }

            CUIToolbarNode pNode = tbItemNode as CUIToolbarNode;
            if (pNode != null)
            {
                if (pNode.Toolbar == fly.Toolbar)
                {
                    return true;
                }
                return IsCircularReference(fly, pNode.Parent as CUITreeNode);
            }
            CUIToolbarFlyoutNode flyNode = tbItemNode as CUIToolbarFlyoutNode;
            if (flyNode != null)
            {
                if (flyNode.Toolbar == fly.Toolbar)
                {
                    return true;
                }
                return IsCircularReference(fly, flyNode.Parent as CUITreeNode);
            }
            return false;
        }
        /// <summary>
        /// With reuseNode set, the existing children are indexed by tag and cleared. Each item then
        /// reuses its old node or gets a new node chosen by the item's type. Hashtable rejects null
        /// keys, so children need non-null tags, and for duplicate tags only the first is kept.
        /// </summary>
        internal static void populateToolbarItems(Toolbar tb, CustomizationSection cui, CUITreeNode parent, bool reuseNode)
        {
			if (tb == null)
            {
                return;
            }
            Hashtable nodeDataTable = null;
            if (reuseNode)
            {
                nodeDataTable = new Hashtable();
                foreach (CUITreeNode node in parent.Nodes)
                {
                    if (!nodeDataTable.ContainsKey(node.Tag))
                    {
                        nodeDataTable.Add(node.Tag, node);
                    }
                }
                parent.Nodes.Clear();
            }
            foreach (object tbItemTag in tb.ToolbarItems)
            {
            	ToolbarButton btn = tbItemTag as ToolbarButton;
                ToolbarControl ctrl = tbItemTag as ToolbarControl;
                ToolbarFlyout tbFlyout = tbItemTag as ToolbarFlyout;
                CUITreeNode tbItemNode = null;
                if (reuseNode && (nodeDataTable != null) && nodeDataTable.Contains(tbItemTag))
                {
                    tbItemNode = nodeDataTable[tbItemTag] as CUITreeNode;
                }
                if (tbItemNode == null)
                {
                    if (btn != null)
                    {
                        // Separators are ToolbarButton objects with IsSeparator set, so they are
                        // tested before ordinary buttons.
                        if (btn.IsSeparator)
                        {
                            tbItemNode = new CUIToolbarItemSeparatorNode(btn, cui);
                        }
                        else
                        {
                            tbItemNode = new CUIToolbarItemNode(btn, cui);
                        }
                    }
                    else if (ctrl != null)
                    {
                        tbItemNode = new CUIToolbarControlNode(ctrl, cui);
                    }
                    else if (tbFlyout != null)
                    {
                        // The flyout node is added before the check, and the walk starts at
                        // parent. A circular flyout stays childless and IsCircular is set, which
                        // keeps population from recursing without end. The local is then nulled so
                        // that the node is not added a second time below.
                        tbItemNode = new CUIToolbarFlyoutNode(tbFlyout, cui);
                        tbFlyout.IsCircular = false;
                        parent.Nodes.Add(tbItemNode);
                        if ( ! IsCircularReference(tbItemNode as CUIToolbarFlyoutNode, parent))
                        {
                            tbItemNode.PopulateChildNodes();
                        }
                        else
                        {
                            tbFlyout.IsCircular = true;
                        }
                        tbItemNode = null;
                    }
                }
				// Reused nodes, flyouts included, are added without the circular check or
				// repopulation.
				if (tbItemNode != null)
				{
					parent.Nodes.Add(tbItemNode);
				}
			}
		}
        internal override void UpdateLabel()
        {
            // Newlines in the name become spaces, so the label stays on one line.
            Text = Util.ReplaceNewLineWithSpace(Toolbar.Name);
        }
        #endregion

        #region Context Menu
        protected override void addContextMenuItems(System.Windows.Forms.ContextMenu cm)
        {
            this.addEditMenuItem(cm, "CM_InsertSeparator", new System.EventHandler(this.appendToolbarItemSeparator));
            this.addMenuItemSeparator(cm);
            this.addEditMenuItem(cm, "CM_CopyToRibbonPanels", new System.EventHandler(this.cm_CopyToRibbonPanels_Click));
			this.addEditMenuItem(cm, "CM_NewToolbar", new System.EventHandler(this.cm_NewToolbar_Click));
			this.addEditMenuItem(cm, "CM_NewFlyout", new System.EventHandler(this.appendNewFlyout));
			this.addContextMenuRenameDelete(cm,new System.EventHandler(this.cm_Rename_Click),new System.EventHandler(this.cm_Remove_Click), false);
			this.addContextMenuDuplicateCopyPaste(cm);
		}
		private void appendToolbarItemSeparator( object sender, System.EventArgs e)
		{
			// The last child is passed as the anchor for the new separator. LastNode is null when
			// there are no items.
			this.addToolbarItemSeparator(this,LastNode);
		}
		private void appendNewFlyout( object sender, System.EventArgs e)
		{
			// The new flyout is anchored on the last child, just as the separator is.
			this.addToolbarFlyout(this,LastNode);
		}
		#endregion
		/// <summary>
		/// A new ToolbarButton could have been added to this Toolbar
		/// So the child nodes of the ToolbarNode are refreshed.
		/// </summary>
		private void Toolbar_Modified(object sender, EventArgs e)
		{
			// The rebuild is skipped when the tag is no longer a Toolbar. Otherwise children are
			// rebuilt with reuse on, so existing nodes and their subtrees are kept.
			if ( Toolbar != null )
			{
				populateToolbarItems(Toolbar, mCUIFile, this, true);
			}
		}
    }
}
