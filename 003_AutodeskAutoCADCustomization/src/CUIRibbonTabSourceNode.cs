/*
 * Tree node for one ribbon tab source in the source tree; its children are panel reference nodes
 * built from the tab's Items. In populate-workspace mode it detaches those children, keeps them,
 * and marks its checkbox from the workspace's tab list; the exit call re-attaches them, so the two
 * calls are used in pairs. Dropping panels or panel references onto it adds a reference to Items,
 * with a full clone optionally copying the panel into this file first. Node order is kept equal to
 * the Items order throughout.
 */
namespace Autodesk.AutoCAD.Customization
{
    using System;
    using System.Windows.Forms;
    using System.Collections;

    internal class CUIRibbonTabSourceNode : CUIRibbonContainerTreeNode
    {
        /// <summary>
        /// Panels and panel references may become children; other source tabs only siblings.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
        {
            new DropPlayloadType(typeof(CUIRibbonPanelSourceNode), AllowedDropType.Child),
            new DropPlayloadType(typeof(CUIRibbonPanelSourceReferenceNode), AllowedDropType.Child),
            new DropPlayloadType(typeof(CUIRibbonTabSourceNode), AllowedDropType.Sibling)
        };

        /// <summary>
        /// One-shot flag set for a brand-new tab, so the first rename also sets Text; setNewName
        /// clears it after use.
        /// </summary>
        internal bool mUpdateTitleToo = false;

        // Used when populating a workspace
        // Keeps track of the left side nodes after hiding them
        private ArrayList mHiddenPanels = new ArrayList();


        public CUIRibbonTabSourceNode(RibbonTabSource tabSource, CustomizationSection cuiFile)
            : base(cuiFile, tabSource, NodeTypes.RibbonTab, TreeNodeImageIndex.RibbonTab, null, true)
        {
            UpdateLabel();
        }

        /// <summary>
        /// Children are moved into mHiddenPanels and the node left empty; ExitPopulateWorkspaceMode
        /// is needed to put them back.
        /// </summary>
        public void EnterPopulateWorkspaceMode(Workspace ws)
        {
            // Save the left side tree nodes and remove them from the tree
            foreach (TreeNode node in Nodes)
                mHiddenPanels.Add(node);
            Nodes.Clear();

            // Check the checkboxes of the tabSources that exist in the workspace
            foreach (WSRibbonTabSourceReference wsTabSrcRef in ws.WorkspaceRibbonRoot.WorkspaceTabs)
            {
                if (wsTabSrcRef == null || wsTabSrcRef.TabSource == null)
                    continue;

                // Exact ordinal match on group name and tab id checks the box and ends the loop.
                // An earlier Indeterminate state can therefore still be overwritten by a later
                // match.
                if (string.CompareOrdinal(wsTabSrcRef.MenuGroup, TabSource.MenuGroup.Name) == 0 &&
                    string.CompareOrdinal(wsTabSrcRef.TabId, TabSource.ElementID) == 0)
                {
                    // tab in this CUI as well
                    MSTreeView.SetCheckState(this, CheckState.Checked, true);
                    break;
                }
                else
                {
                    string sLabel = (!string.IsNullOrEmpty(TabSource.Text)) ? TabSource.Text : TabSource.Name;
                    // sLabel equals Text unless Text is empty, so this only applies when the tab
                    // has a title; a reference from a workspace of another file whose tab has the
                    // same title triggers it.
                    if (sLabel == TabSource.Text && this.CUIFile != ws.CustomizationSection &&
                        string.CompareOrdinal(wsTabSrcRef.TabSource.Text, sLabel) == 0)
                    {
                        // tab exists in another CUI file, add as tri-state with checbox unchecked
                        MSTreeView.SetCheckState(this, CheckState.Indeterminate, false);
                    }
                }
            }
        }

        internal RibbonTabSource TabSource { get { return Tag as RibbonTabSource; } }

        internal override void UpdateLabel()
        {
            if (TabSource == null)
                return;

            this.Text = Util.ReplaceNewLineWithSpace(!string.IsNullOrEmpty(TabSource.Name) ?
                TabSource.Name : TabSource.Text);
        }

        /// <summary>
        /// Re-adds the saved nodes in their original order after any current children, clears the
        /// list, then unchecks the box.
        /// </summary>
        public void ExitPopulateWorkspaceMode()
        {
            // Reset the left side tree nodes and remove the potential hidden items from the right side column
            // Reset the checkbox states for the ones that might not be checked
            foreach (TreeNode node in mHiddenPanels) 
                Nodes.Add(node);
            mHiddenPanels.Clear();

            MSTreeView.SetCheckboxState(this, CheckState.Unchecked);
        }


        /// <summary>
        /// One reference node per entry in Items, in the same order.
        /// </summary>
        internal override void PopulateChildNodes()
        {
            if (TabSource == null)
                return;

            //Create panel source reference nodes
            foreach (RibbonPanelSourceReference panelRef in TabSource.Items)
            {
                CUIRibbonPanelSourceReferenceNode panelRefNode = new CUIRibbonPanelSourceReferenceNode(panelRef, mCUIFile);
                Nodes.Add(panelRefNode);
            }
        }

        /// <summary>
        /// Name always changes; Text changes too only on the first rename after CreateNewRibbonTab
        /// set the flag.
        /// </summary>
        protected override void setNewName(string name)
        {
            if (TabSource == null)
                return;

            TabSource.Name = name;
            if (mUpdateTitleToo)
            {
                TabSource.Text = name;
                mUpdateTitleToo = false;
            }
        }

        internal override void cm_Paste_Click(object sender, EventArgs e)
        {
            // Passes true to the base paste.
            base.DoPaste(sender, e, true);
        }

        /// <summary>
        /// A dropped tab source goes to the parent. A panel reference is copied, and its panel is
        /// looked up in the original's menu group. A source panel gets a new reference by
        /// ElementID. Anything else returns null. The returned value is the new reference stored in
        /// the created node's Tag.
        /// </summary>
        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            if (sourceNode == null) 
                return null;

            if (sourceNode is CUIRibbonTabSourceNode)
                return parentHandleCloning(sourceNode, nodeOver, noMode, ref mAction, ref cAction);

            RibbonPanelSourceReference panelRef = null;
            RibbonPanelSource panelSource = null;

            //can be a panel source of panel source reference
            if(sourceNode is CUIRibbonPanelSourceReferenceNode)
            {
                CUIRibbonPanelSourceReferenceNode panelRefNode = sourceNode as CUIRibbonPanelSourceReferenceNode;

                RibbonPanelSourceReference origPanelRef = panelRefNode.PanelSourceReference;

                if (origPanelRef == null) 
                    return null;

                panelRef = new RibbonPanelSourceReference(this.TabSource);
                panelRef.CopyFrom(origPanelRef);

                string sPanelId = origPanelRef.PanelId;

                if (!string.IsNullOrEmpty(sPanelId) && origPanelRef.MenuGroup != null)
                    panelSource = origPanelRef.MenuGroup.RibbonRoot.FindPanel(sPanelId);
            }
            else if(sourceNode is CUIRibbonPanelSourceNode)
            {
                CUIRibbonPanelSourceNode sourcePanelElementNode = sourceNode as CUIRibbonPanelSourceNode;
                if (sourcePanelElementNode.PanelSource == null) 
                    return null;

                panelRef = new RibbonPanelSourceReference(this.TabSource);
                panelRef.PanelId = sourcePanelElementNode.PanelSource.ElementID; 
                panelSource = sourcePanelElementNode.PanelSource;
            }
            else
                return null;

            //Clone referenced panel source
            if (cAction == ContainerCloneAction.Clone && panelSource != null)
            {
                RibbonPanelSource clonedPanel = null;
                foreach (string alias in panelSource.Aliases)
                {
                    clonedPanel = CUIFile.MenuGroup.RibbonRoot.FindPanelWithAlias(alias);
                    if (clonedPanel != null)
                        break;
                }

                ContainerCloneAction retAction = ContainerCloneAction.Reference; //reference doesn't send aliases to remove below
                if (clonedPanel == null)
                    clonedPanel = CUIFile.MenuGroup.RibbonRoot.RibbonPanelSources.Clone(panelSource, null, ref retAction) as RibbonPanelSource;

                //update referenced tab pointer
                if (clonedPanel != null)
                    panelRef.PanelId = clonedPanel.ElementID;
            }

            // Dropping onto a panel reference inserts before it in Items; otherwise the reference
            // is appended.
            CUIRibbonPanelSourceReferenceNode nodeOverPanelSourceNode = nodeOver as CUIRibbonPanelSourceReferenceNode;
            if (nodeOverPanelSourceNode != null && nodeOverPanelSourceNode.PanelSourceReference != null)
            {
                int iPos = TabSource.Items.IndexOf(nodeOverPanelSourceNode.PanelSourceReference);
                TabSource.Items.Insert(iPos, panelRef);
            }
            else
                TabSource.Items.Add(panelRef);

            CUIRibbonPanelSourceReferenceNode node = new CUIRibbonPanelSourceReferenceNode(
                panelRef, mCUIFile);
            // The node is placed at the same position the data was given in the tab source.
            Nodes.Insert(TabSource.Items.IndexOf(panelRef), node);

            this.Ribbon.SetIsModified();

            return node.Tag;
        }


        private bool HasPanel(string sId)
        {
            foreach (CUIRibbonPanelSourceReferenceNode node in Nodes)
            {
                if (string.CompareOrdinal(node.PanelSourceReference.PanelId, sId) == 0)
                    return true;
            }

            return false;
        }

        /// <summary>
        /// Same-type target goes to the parent. Otherwise Items is reordered, the children rebuilt
        /// from it, and the ribbon flagged as modified.
        /// </summary>
        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            if (insertionNode.GetType() == this.GetType())
                return (parentHandleReordering(nodes, insertionNode, insertAfter));

            if (TabSource == null)
                return null;

            ReOrderingNodes(TabSource.Items, nodes, insertionNode, insertAfter);

            rePopulateChildNodes();
            this.Ribbon.SetIsModified();
            return Nodes;
        }

        /// <summary>
        /// Unlike the panel reference node, this one supplies a rename handler and adds
        /// duplicate/copy/paste entries.
        /// </summary>
        protected override void addContextMenuItems(ContextMenu cm)
        {
            //Add new Source Tab
            addMenuItemSeparator(cm);
            addEditMenuItem(cm, "CM_NewTab", new EventHandler(cm_NewTab_Click));
            
            //Add common Rename/Delete items
            addContextMenuRenameDelete(cm, new EventHandler(cm_Rename_Click), new EventHandler(cm_Remove_Click), true);

            addContextMenuDuplicateCopyPaste(cm);
        }

        /// <summary>
        /// New tabs are created by the parent root tabs node.
        /// </summary>
        protected void cm_NewTab_Click(object sender, EventArgs e)
        {
            CUIRootRibbonTabsNode parentRoot = this.Parent as CUIRootRibbonTabsNode;
            parentRoot.CreateNewRibbonTab();
        }


        protected override void cm_Remove_Click(object sender, EventArgs e)
        {
            MSTreeView.RemoveSelectedNodes(true, false);
        }

        /// <summary>
        /// Removes the tab source from this file's ribbon tab collection; the tree node itself is
        /// removed by the caller.
        /// </summary>
        protected override bool OnDeleteElement()
        {
            CUIFile.MenuGroup.RibbonRoot.RibbonTabSources.Remove(this.TabSource);

            return true;
        }
    }
}
