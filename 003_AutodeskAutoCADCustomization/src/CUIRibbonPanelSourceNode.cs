/*
 * Builds and maintains the tree node for a ribbon panel source. Its first child is a dialog box
 * launcher node, followed by one node per row and one per slideout break in the panel's items.
 * Rows are numbered by their position among rows, and that label is also written into each row's
 * Text. Cloning a row, reordering children and renaming all edit the panel model, then rebuild or
 * relabel nodes and mark the panel modified. Deleting the panel removes it from the ribbon and
 * rebuilds every tab and workspace-tab node that referenced it.
 */
using System;
using System.Text;
using System.Collections.ObjectModel;
using System.Collections;
using System.Windows.Forms;
using Autodesk.AutoCAD.Interop;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Represents a CUI Ribbon PanelSource node.
    /// </summary>
    internal class CUIRibbonPanelSourceNode : CUIRibbonContainerTreeNode
    {
        #region Create CUIRibbonPanelSourceNode
        public CUIRibbonPanelSourceNode(RibbonPanelSource ps, CustomizationSection cuiFile)
            : base(cuiFile, ps, NodeTypes.RibbonPanelSource, TreeNodeImageIndex.RibbonPanel, null, false)
        {
            UpdateLabel();
            // The launcher node is added at construction, so PopulateChildNodes finds Nodes
            // non-empty and appends rows after it without adding a second launcher.
            Nodes.Add(new CUIRibbonDialogBoxLauncherNode(PanelSource.DialogBoxLauncher, CUIFile));
        }
        #endregion

        internal RibbonPanelSource PanelSource
        {
            get { return this.Tag as RibbonPanelSource; }
        }

        internal override void UpdateLabel()
        {
            if (PanelSource != null)
            {
                // Name takes precedence over Text. When Name is null or empty, Text is shown, with
                // line breaks turned into spaces.
                Text = (string.IsNullOrEmpty(PanelSource.Name) ? PanelSource.Text : PanelSource.Name).ReplaceNewLineWithSpace();
            }
        }

        internal override void PopulateChildNodes()
        {
            // rowCount grows only on rows. For items [Row, PanelBreak, Row], the nodes become
            // launcher, row 1, slideout separator, row 2, with each label formatted from the
            // TV_Row resource.
            int rowCount = 1;
            bool hasPanelBreak = false;
            // The launcher is added only to an empty collection; nothing here removes existing
            // children.
            if (Nodes.Count == 0)
            {
                Nodes.Add(new CUIRibbonDialogBoxLauncherNode(PanelSource.DialogBoxLauncher, CUIFile));
            }
            foreach (RibbonItem item in PanelSource.Items)
            {
                if (item is RibbonRow)
                {
                    RibbonRow row = item as RibbonRow;

                    CUIRibbonRowNode node = new CUIRibbonRowNode(row, CUIFile);
                    node.Text = String.Format(LocalResources.GetString("TV_Row"), rowCount++);
                    node.PopulateChildNodes();

                    Nodes.Add(node);
                }
                else if (item is RibbonPanelBreak)
                {
                    RibbonPanelBreak rowPanelBreak = item as RibbonPanelBreak;
                    CUIRibbonPanelSlideoutSeparatorNode rrsbNode = new CUIRibbonPanelSlideoutSeparatorNode(rowPanelBreak, CUIFile);
                    Nodes.Add(rrsbNode);
                    hasPanelBreak = true;
                }
            }
            // With no break in the model, one is created, appended to the end of PanelSource.Items
            // and shown. This changes the model itself, so after this runs the panel contains a
            // break.
            if (!hasPanelBreak)
            {
                RibbonPanelBreak panelBreak = new RibbonPanelBreak(PanelSource);
                PanelSource.Items.Add(panelBreak);
                CUIRibbonPanelSlideoutSeparatorNode rrsbNode = new CUIRibbonPanelSlideoutSeparatorNode(panelBreak, CUIFile);
                Nodes.Add(rrsbNode);
            }
        }

        internal override object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MultiSelectTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            // A panel dropped onto a panel is handed to the parent, with this node as nodeOver,
            // which places it among the panels.
            if (sourceNode is CUIRibbonPanelSourceNode)
            {
                return (Parent as CUITreeNode).OnCloneNode(sourceNode, this, noMode, ref mAction, ref cAction);
            }

            // Row sources are cloned; any other source gets null.
            CUIRibbonRowNode ns = sourceNode as CUIRibbonRowNode;
            if (ns == null)
                return null;

            RibbonRow row = ns.Row;

            // The copy is owned by this panel and appended at the end of Items whatever noMode is;
            // the return value is the new model row, not its tree node.
            RibbonRow newRow = new RibbonRow(PanelSource);
            newRow.CopyFrom(row);

            PanelSource.Items.Add(newRow);
            CUIRibbonRowNode rns = new CUIRibbonRowNode(newRow, CUIFile);
            Nodes.Add(rns);

            UpdateRowFlagAndLabel();

            PanelSource.SetIsModified();

            return newRow;
        }

        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            // An insertion point at another panel source means a move among panels, so the parent
            // does the reordering.
            if (insertionNode.GetType() == GetType())
            {
                return parentHandleReordering(nodes, insertionNode, insertAfter);
            }

            // Otherwise the dragged items are reordered within this panel's Items, then the
            // children are rebuilt from the model and the rows renumbered.
            ReOrderingNodes(PanelSource.Items, nodes, insertionNode, insertAfter);
            rePopulateChildNodes();

            UpdateRowFlagAndLabel();

            PanelSource.SetIsModified();

            return Nodes;
        }

        protected override void addContextMenuItems(ContextMenu cm)
        {
            addMenuItemSeparator(cm);

            addEditMenuItem(cm, "CM_NewPanel", new EventHandler(cm_NewRibbonPanel_Click));
            addEditMenuItem(cm, "CM_NewRow", new EventHandler(cm_NewRibbonRow_Click));
            addContextMenuRenameDelete(cm,
                new EventHandler(cm_Rename_Click),
                new EventHandler(cm_Remove_Click),
                false);

            addContextMenuDuplicateCopyPaste(cm);
        }

        internal override void cm_Rename_Click(object sender, EventArgs e)
        {
            startLabelEdit(this);
        }

        protected override void cm_Remove_Click(object sender, EventArgs e)
        {
            // Removes every selected node, passing true as the first flag, as the split-button
            // removal does.
            MSTreeView.RemoveSelectedNodes(true, false);
            return;
        }

        /// <summary>
        /// The tab and workspace-tab nodes that reference this panel must be found before the panel
        /// is removed, because the lookup uses the panel's ElementID. They are rebuilt after the
        /// removal. Every tab that references the panel is collected.
        /// </summary>
        protected override bool OnDeleteElement()
        {
            Collection<CUIRibbonTabSourceNode> tabsToUpdate = new Collection<CUIRibbonTabSourceNode>();
            foreach (RibbonTabSource ts in CUIFile.MenuGroup.RibbonRoot.RibbonTabSources)
            {
                // Tabs are matched by this panel's ElementID. A matching tab that has no tree node
                // is skipped, so it is not rebuilt later.
                RibbonPanelSourceReference panelref = ts.Find(PanelSource.ElementID);
                if (panelref != null)
                {
                    CUIRibbonTabSourceNode tsnode = MSTreeView.FindTreeNodeTag(ts) as CUIRibbonTabSourceNode;
                    if (tsnode == null)
                        continue;
                    tabsToUpdate.Add(tsnode);
                    continue;
                }
            }

            Collection<CUIWSRibbonTabNode> wsTabsToUpdate = new Collection<CUIWSRibbonTabNode>();
            // For each affected tab, every workspace whose tree node exists and whose ribbon root
            // references that tab, by menu group name and element ID, contributes a workspace-tab
            // node. A tab used in two workspaces therefore yields two entries.
            foreach (CUIRibbonTabSourceNode tnode in tabsToUpdate)
            {
                foreach (Workspace t in CUIFile.Workspaces)
                {
                    CUIWorkspaceNode wsNode = MSTreeView.FindTreeNodeTag(t) as CUIWorkspaceNode;
                    if (wsNode == null)
                        continue;
                    WSRibbonTabSourceReference wstab = t.WorkspaceRibbonRoot.FindTabReference(tnode.TabSource.MenuGroup.Name, tnode.TabSource.ElementID);
                    if (wstab == null)
                        continue;
                    CUIWSRibbonTabNode wsTabNode = wsNode.MSTreeView.FindTreeNodeTag(wstab) as CUIWSRibbonTabNode;
                    if (wsTabNode == null)
                        continue;

                    wsTabsToUpdate.Add(wsTabNode);
                }
            }

            Ribbon.RemovePanel(PanelSource);

            foreach (CUIRibbonTabSourceNode tabsNode in tabsToUpdate)
            {
                tabsNode.rePopulateChildNodes();
            }

            foreach (CUIWSRibbonTabNode wstabNode in wsTabsToUpdate)
            {
                wstabNode.rePopulateChildNodes();
            }

            return true;
        }

        protected override void setNewName(string name)
        {
            PanelSource.Name = name;
            // mSetTitleToo makes one rename also set the displayed Text. It then clears itself, so
            // the next rename changes only Name.
            if (mSetTitleToo)
            {
                PanelSource.Text = name;
                mSetTitleToo = false;
            }
            // Panel reference nodes under the ribbon tabs node show this panel's label, so they
            // are refreshed after the rename.
            UpdateLabelOfPanelReferences(GetRibbonTabsNode());
        }

        void panel_Modified(object sender, EventArgs e)
        {
            UpdateLabelOfPanelReferences(GetRibbonTabsNode());
        }

        /// <summary>
        /// Walks exactly two levels below the given node, tab nodes and then their children. It
        /// relabels each panel reference whose PanelId equals this panel's Id; deeper nodes are not
        /// visited. A null node or null model does nothing.
        /// </summary>
        private void UpdateLabelOfPanelReferences(CUITreeNode node)
        {
            if (node == null || PanelSource == null)
                return;

            foreach (CUITreeNode tabNode in node.Nodes)
            {
                foreach (CUITreeNode n in tabNode.Nodes)
                {
                    CUIRibbonPanelSourceReferenceNode panelref = n as CUIRibbonPanelSourceReferenceNode;
                    if (panelref != null && panelref.PanelSourceReference.PanelId == PanelSource.Id)
                    {
                        n.UpdateLabel();
                    }
                }
            }
        }

        /// <summary>
        /// Numbers only row nodes, in collection order; launcher and separator nodes are skipped
        /// without using up a number. For children launcher, row, break, row, the rows get indexes
        /// 1 and 2. A row whose label already matches keeps it, and its Row.Text is left as is.
        /// </summary>
        internal static void UpdateRowLabels(TreeNodeCollection nodes)
        {
            string rowStr = LocalResources.GetString("TV_Row");
            int index = 1;
            foreach (CUITreeNode node in nodes)
            {
                string text = String.Format(rowStr, index);
                CUIRibbonRowNode rowNode = node as CUIRibbonRowNode;
                if (rowNode != null)
                {
                    if (text != node.Text)
                    {
                        rowNode.Text = text;
                        if (rowNode.Row != null)
                            rowNode.Row.Text = text;
                    }

                    index++;
                }
            }
        }

        internal void UpdateRowFlagAndLabel()
        {
            UpdateRowLabels(Nodes);
        }

        protected override bool itemExist(string name)
        {
            // Compares the name, ignoring case, with every panel source in the parent's
            // collection, this panel included. If the parent's tag is not such a collection, the
            // result is false.
            RibbonPanelSourceCollection collection = Parent.Tag as RibbonPanelSourceCollection;
            if (collection != null)
            {
                foreach (RibbonPanelSource tbs in collection)
                {
                    if (String.Compare(tbs.Name, name, true) == 0)
                        return true;
                }
            }

            return false;
        }
        /// <summary>
        /// A one-shot flag, read and cleared by setNewName.
        /// </summary>
        internal bool mSetTitleToo;

        /// <summary>
        /// Panels are accepted as siblings and rows as children.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
            {
                    new DropPlayloadType (typeof(CUIRibbonPanelSourceNode), AllowedDropType.Sibling),
                    new DropPlayloadType (typeof(CUIRibbonRowNode), AllowedDropType.Child)
            };
    }
}
