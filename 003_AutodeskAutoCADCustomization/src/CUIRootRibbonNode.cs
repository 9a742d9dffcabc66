/*
 * Builds the ribbon branch of the customization tree and turns drag-and-drop and reorder actions
 * on it into edits of the file's ribbon data. A root node creates three children, for tab sources,
 * panel sources and contextual tab states, and passes clone requests to the one whose type matches
 * the dragged node's parent. Each node keeps its model object in Tag, such as a selector, a
 * collection or a panel. Edits change the collections under CUIFile.MenuGroup.RibbonRoot, then
 * rebuild the affected nodes and mark the data modified. The contextual-state nodes share the
 * MainForm.ShowEmptyRibbonTabSelector flag with the context menu that toggles it.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.AutoCAD.Customization;
using Autodesk.AutoCAD.Internal;
using Autodesk.Windows;
using MSTreeview = Autodesk.AutoCAD.Customization.MultiSelectTreeview;


namespace Autodesk.AutoCAD.Customization
{
    //
    // RootRibbonNode Class
    //
    internal class CUIRootRibbonNode : CUIRibbonContainerTreeNode
    {
        /// <summary>
        /// The section passed to the constructor, also given to the base class; PopulateChildNodes
        /// reads the ribbon collections from it.
        /// </summary>
        CustomizationSection cuiFile;
        public CUIRootRibbonNode(CustomizationSection cui)
            : base(cui, null, NodeTypes.RibbonRoot, TreeNodeImageIndex.RibbonRoot, "TV_RibbonRoot", true)
        {
            cuiFile = cui;
            // Starts lazy, so the first PopulateChildNodes only adds a placeholder and the three
            // child nodes are built later, once mLazyLoad is false.
            mLazyLoad = true;
        }

        // Loads all the child nodes for this node.
        internal override void PopulateChildNodes()
        {
            if (mLazyLoad)
            {
                createLazyNode();
                return;
            }

            // Without a customization section there are no ribbon collections to show, so the node
            // stays empty.
            if (cuiFile == null) return;

            // Each child wraps one collection of the same RibbonRoot: tab sources, panel sources
            // and the contextual tab selectors.
            CUIRootRibbonTabsNode tabs = new CUIRootRibbonTabsNode(cuiFile.MenuGroup.RibbonRoot.RibbonTabSources, cuiFile);
            CUIRootRibbonPanelsNode panels = new CUIRootRibbonPanelsNode(cuiFile.MenuGroup.RibbonRoot.RibbonPanelSources, cuiFile);
            CUIRibbonContextualTabStatesNode cSelsNode = new CUIRibbonContextualTabStatesNode(cuiFile.MenuGroup.RibbonRoot.RibbonTabSelectors, cuiFile);

            // Children are added before they are populated, in the fixed order tabs, panels,
            // contextual states. A child that is still lazy only gets its placeholder here.
            Nodes.Add(tabs);
            Nodes.Add(panels);
            Nodes.Add(cSelsNode);

            tabs.PopulateChildNodes();
            panels.PopulateChildNodes();
            cSelsNode.PopulateChildNodes();
        }

        /// <summary>
        /// Hands the clone to the child whose type equals the type of the dragged node's parent.
        /// For example, a panel source dragged from under a CUIRootRibbonPanelsNode is cloned by
        /// this root's panels child. If no child type matches, nothing is cloned and null is
        /// returned.
        /// </summary>
        internal override Object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MSTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {

            foreach (CUITreeNode node in this.Nodes)
            { 
                if (sourceNode.Parent.GetType() == node.GetType())
                {
                    return node.OnCloneNode(sourceNode, nodeOver, noMode, ref mAction, ref cAction);
                }
            }
            return null;
        }

        /// <summary>
        /// Drops of tab sources and panel sources are accepted here as children, and OnCloneNode
        /// then routes them to the matching child.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
            {new DropPlayloadType(typeof(CUIRibbonPanelSourceNode), AllowedDropType.Child), new DropPlayloadType(typeof(CUIRibbonTabSourceNode), AllowedDropType.Child)};
    }

    //
    // RibbonContextualTabStatesNode Class
    //
    internal class CUIRibbonContextualTabStatesNode : CUIRibbonContainerTreeNode
    {
        /// <summary>
        /// The selector collection becomes the node's Tag, which the TabSelectors property reads
        /// back.
        /// </summary>
        public CUIRibbonContextualTabStatesNode(RibbonTabSelectorCollection tabSelector, CustomizationSection cui)
            : base(cui, tabSelector, NodeTypes.RibbonContextualTabStates, TreeNodeImageIndex.RibbonContextualTabStates, "TV_RibbonContextualTabStates", true)
        {
            mLazyLoad = true; // lazy loading for better performance
        }
        internal RibbonTabSelectorCollection TabSelectors
        {
            get { return Tag as RibbonTabSelectorCollection; }
        }

        // Loads all the child nodes for this node.
        internal override void PopulateChildNodes()
        {
            if ( mLazyLoad )
            {
                createLazyNode();
                return;
            }
            
            PopulateChildNodesWorker();
        }

        /// <summary>
        /// Builds one child per rule of the contextual tab evaluator, in the evaluator's rule order
        /// and not in the order of TabSelectors. If the evaluator is null, no children are built.
        /// </summary>
        internal void PopulateChildNodesWorker()
        {
            if (Autodesk.AutoCAD.Internal.Windows.RibbonContent.ContextualTabEvaluator == null)
                return;

            // Read once, so every rule in this pass is filtered by the same setting.
            bool showEmpty = MainForm.ShowEmptyRibbonTabSelector;

            // Maps a rule id to its selector. When empty selectors are hidden, only selectors with
            // at least one tab are entered. Rule values among the entered selectors must be
            // distinct, because Dictionary.Add throws ArgumentException on a repeated key.
            Dictionary<string, RibbonTabSelector> scs = null;
            if (TabSelectors.Count > 0)
            {
                scs = new Dictionary<string, RibbonTabSelector>();
                foreach (RibbonTabSelector tabSel in TabSelectors)
                {
                    String[] tabs = tabSel.Tabs;
                    if (showEmpty || (tabs != null && tabs.Length > 0))
                    {
                        scs.Add(tabSel.Rule, tabSel);
                    } 
                }
            }

            // Example: rules A and B, with only A having a selector that lists tabs. When the flag
            // is off, only A gets a node. When it is on, B also gets a node, backed by a new empty
            // selector.
            foreach (Autodesk.AutoCAD.Ribbon.Rule rule in Autodesk.AutoCAD.Internal.Windows.RibbonContent.ContextualTabEvaluator.Rules)
            {
                RibbonTabSelector ts = null;
                if (scs != null)
                    scs.TryGetValue(rule.Uid, out ts);

                // A rule with no usable selector is either skipped or given a new empty selector.
                // That selector is added to the file's TabSelectors collection, so showing empty
                // items changes the customization data.
                if (ts == null)
                {
                    if (!showEmpty) continue; // hide empty item as default
                    ts = new RibbonTabSelector();
                    ts.Rule = rule.Uid;
                    TabSelectors.Add(ts);
                }

                // The node label is the rule's display name, not anything stored in the selector.
                CUIRibbonTabSelectorNode nTabSel = new CUIRibbonTabSelectorNode(rule.DisplayName, ts, CUIFile);
                Nodes.Add(nTabSel);
                nTabSel.PopulateChildNodes();
            }
        }

        // Context menu items
        protected override void addContextMenuItems( ContextMenu cm )
        {
            // The check mark shows the inverse of the show-empty flag: it is checked when only
            // selectors in use are listed.
            MenuItem miOnlyHasItems = new MenuItem(LocalResources.GetString("CM_OnlyShowItemsInUse"), new EventHandler(cm_OnlyShowItemsInUse_Click));
            miOnlyHasItems.Enabled = IsEditEnable;
            miOnlyHasItems.Checked = !MainForm.ShowEmptyRibbonTabSelector;
            cm.MenuItems.Add(miOnlyHasItems);

        }

        /// <summary>
        /// Toggles the show-empty flag and raises an event through the TreeViewControl of whichever
        /// view hosts this tree.
        /// </summary>
        protected void cm_OnlyShowItemsInUse_Click(object sender, EventArgs e)
        {
            if (sender is MenuItem)
            {

                TreeViewControl tvc = null;
                // The hosting view is found two parents above the tree view control. Under any
                // other host there is no TreeViewControl, and the click does nothing.
                if (this.TreeView.Parent.Parent is CustomizeTreeView)
                {
                    tvc = (this.TreeView.Parent.Parent as CustomizeTreeView).TreeViewControl;
                }
                else if (this.TreeView.Parent.Parent is TransferTreeView)
                {
                    tvc = (this.TreeView.Parent.Parent as TransferTreeView).TreeViewControl;
                }

                if (tvc == null)
                    return;

                MenuItem toggleMenuItem = sender as MenuItem;
                // A WinForms MenuItem does not flip its own Checked state when clicked, so Checked
                // still holds the inverse of the old flag, and assigning it flips the setting.
                // Example: flag false, so Checked is true, and the click sets the flag to true.
                MainForm.ShowEmptyRibbonTabSelector = toggleMenuItem.Checked;

                // The toggle is reported as an event carrying the item text and its checked state,
                // and this node does not rebuild itself.
                tvc.FireMenuItemToggledEvent(new MenuItemToggledArgs(toggleMenuItem.Text, toggleMenuItem.Checked));
            }
        }
    }


    //
    // RibbonTabSelectorNode Class
    //
    internal class CUIRibbonTabSelectorNode : CUIRibbonContainerTreeNode
    {
        /// <summary>
        /// The label comes from the caller, the rule's display name, and UpdateLabel is overridden
        /// to do nothing so it keeps that text.
        /// </summary>
        public CUIRibbonTabSelectorNode(String text, RibbonTabSelector ps, CustomizationSection cuiFile)
            : base(cuiFile, ps, NodeTypes.RibbonTab, TreeNodeImageIndex.RibbonTabSelector, null, false)
        {
            Text = text;
        }

        internal RibbonTabSelector TabSelector
        {
            get { return Tag as RibbonTabSelector; }
        }

        internal override void UpdateLabel()
        {
            return;
        }

        // Loads all the child nodes for this node.
        internal override void PopulateChildNodes()
        {
            // A selector without a tab list has no child nodes.
            String[] tabs = TabSelector.Tabs;
            if (tabs == null)
                return;
            // Child order follows the order of names in the selector's Tabs array.
            foreach (String tabName in tabs)
            {
                RibbonTabSource tabSource = CUIFile.MenuGroup.RibbonRoot.FindTab(tabName);
                // A tab name that is not found is skipped, and later tabs in the selector are
                // still shown.
                if (tabSource == null)
                    continue;
                CUIRibbonTabNode nTab = new CUIRibbonTabNode(tabSource, CUIFile);
                Nodes.Add(nTab);
            }
        }

        /// <summary>
        /// Supports moving exactly one tab within the selector; any other number of moved nodes
        /// leaves everything unchanged.
        /// </summary>
        internal override TreeNodeCollection OnReorderingNodes(ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            if (nodes.Count != 1)
                return Nodes;

            RibbonTabSource tab = nodes[0] as RibbonTabSource;
            CUIRibbonTabNode iNode = insertionNode as CUIRibbonTabNode; 
            if (tab != null && iNode != null)
            {
                String tabName = tab.ElementID;
                // Acts only when the dragged tab is already in this selector and is not dropped on
                // itself. The name is removed and then inserted using the target tab's ElementID,
                // and insertAfter is not passed on.
                if (TabSelector.Contains(tabName) && tabName != iNode.TabSource.ElementID)
                {
                    TabSelector.Remove(tabName);
                    if (TabSelector.Insert(tabName, iNode.TabSource.ElementID))
                    {
                        // The children are rebuilt and the selector marked modified only when
                        // Insert reports success.
                        rePopulateChildNodes();
                        TabSelector.SetIsModified();
                    }
                }
            }
            return Nodes;
        }

        /// <summary>
        /// Adds a dragged tab source to this selector and returns the tab source used, or null if
        /// nothing was added.
        /// </summary>
        internal override Object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MSTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            bool isSameFile = (CUIFile == sourceNode.CUIFile);
            CUIRibbonTabSourceNode tabSourceNode = sourceNode as CUIRibbonTabSourceNode;
            if (tabSourceNode == null) return null;

            RibbonTabSource tabSource = tabSourceNode.TabSource;
            if (tabSource == null) return null;

            // cross cui file
            if (isSameFile == false)
            {
                RibbonTabSource newTab = new RibbonTabSource(CUIFile.MenuGroup.RibbonRoot);
                newTab.CopyFrom(tabSource);
                tabSource = newTab;
                CUIFile.MenuGroup.RibbonRoot.RibbonTabSources.Add(tabSource);
            }


            // same file source has element, just ignore

            if (TabSelector.Contains(tabSource.ElementID))
                return null;

            // Dropping onto a tab node places the new tab using that tab's ElementID; dropping
            // anywhere else appends it to the end. A false result from either call adds nothing
            // and returns null.
            if (nodeOver is CUIRibbonTabNode)
            {
                CUIRibbonTabNode itNode = nodeOver as CUIRibbonTabNode;
                String insertName = itNode.TabSource.ElementID;

                if (!TabSelector.Insert(tabSource.ElementID, itNode.TabSource.ElementID))
                    return null;
            }
            else
            {
                if (!TabSelector.Append(tabSource.ElementID))
                    return null;
            }

            // The selector is marked modified before the tree is rebuilt.
            TabSelector.SetIsModified();
            // Within one file, rebuilding this node's children is enough to show the new tab.
            if (isSameFile)
            {
                rePopulateChildNodes();
            }
            else
            {
                // The tree view and selector are read before the grandparent rebuild, which
                // recreates this node's branch. The new node that carries the same selector is
                // then found by tag, expanded and selected.
                MSTreeview treeView = MSTreeView;
                RibbonTabSelector curTabSel = TabSelector;

                (Parent.Parent as CUIContainerTreeNode).rePopulateChildNodes();

                TreeNode node = treeView.FindTreeNodeTag(curTabSel);
                if (node != null)
                {
                    node.Expand();
                    treeView.SelectedNode = node;
                }
            }

            return tabSource;
        }

        /// <summary>
        /// Only tab sources can be dropped on a selector, as children.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
            {new DropPlayloadType(typeof(CUIRibbonTabSourceNode), AllowedDropType.Child)};
    }

    //
    // RootRibbonPanelsNode Class
    //
    internal class CUIRootRibbonPanelsNode : CUIRibbonContainerTreeNode
    {
        /// <summary>
        /// Wraps the file's panel source collection, which becomes the node's Tag and is read back
        /// through PanelSources.
        /// </summary>
        public CUIRootRibbonPanelsNode(RibbonPanelSourceCollection panelSources, CustomizationSection cuiFile)
            : base(cuiFile, panelSources, NodeTypes.RibbonPanels, TreeNodeImageIndex.RibbonPanel, "TV_RibbonPanels", true)
        {
        }

        internal RibbonPanelSourceCollection PanelSources
        {
            get { return Tag as RibbonPanelSourceCollection; }
        }

        /// <summary>
        /// Adds one child per panel source that is not hidden in the editor, in collection order. A
        /// null collection adds nothing.
        /// </summary>
        internal void PopulateChildNodesWorker()
        {
            if (PanelSources == null)
                return;

            foreach (RibbonPanelSource panel in PanelSources)
            {
                if (panel.IsHiddenInEditor)
                    continue;
                CUIRibbonPanelSourceNode panelNode = new CUIRibbonPanelSourceNode(panel, mCUIFile);
                // The label uses Name first, then Text, then the resource "TV_Panel" when both are
                // empty.
                if (!String.IsNullOrEmpty(panel.Name))
                    panelNode.Text = panel.Name;
                else if (!String.IsNullOrEmpty(panel.Text))
                    panelNode.Text = panel.Text;
                else
                    panelNode.Text = LocalResources.GetString("TV_Panel");
                // Each panel node is populated before it is added to this node's children.
                panelNode.PopulateChildNodes();
                Nodes.Add(panelNode);
            }
        }

        // Loads all the child nodes for this node.
        internal override void PopulateChildNodes()
        {
            if (mLazyLoad)
            {
                createLazyNode();
                return;
            }
            
            PopulateChildNodesWorker();
        }

        /// <summary>
        /// Exposes the child tree nodes, not the underlying panel source collection.
        /// </summary>
        public TreeNodeCollection RibbonPanelSources { get { return this.Nodes; } }

        /// <summary>
        /// Converts one toolbar or dashboard item into a ribbon item under parent, or returns null
        /// when there is no equivalent. A button that is neither a separator nor backed by a macro
        /// also returns null. Callers skip null results.
        /// </summary>
        internal RibbonItem CloneToolbarOrDashBoardItem(ToolbarItemBase tib, RibbonItem parent, bool bFromToolbar)
        {
            RibbonItem newItem = null;
            if (tib is ToolbarButton)
            {
                ToolbarButton tb = (ToolbarButton)tib;
                if (tb.IsSeparator)
                {
                    newItem = new RibbonSeparator(parent);
                    // Separators are given the fixed text "--".
                    newItem.Text = "--";
                }
                else if (tb.MenuMacroReference != null && tb.MenuMacroReference.macro != null)
                {
                    // The command button copies the referenced macro but takes its label from the
                    // toolbar button's name.
                    RibbonCommandButton btn = new RibbonCommandButton(parent);
                    btn.CopyFrom(tb.MenuMacroReference.macro);
                    btn.Text = tb.Name;
                    newItem = btn;
                }
            }
            else if (tib is ToolbarFlyout)
            {
                ToolbarFlyout tb = (tib as ToolbarFlyout);
                RibbonSplitButton btn = new RibbonSplitButton(parent);
                btn.Text = tb.FlyoutName;

                // bFromToolbar decides where the flyout reference is looked up: in toolbars when
                // true, in dashboard tool panels when false. The lookup tries this file first,
                // then the main CUI file.
                if (bFromToolbar)
                {
                    Toolbar tbar = mCUIFile.MenuGroup.Toolbars.FindToolbarWithAlias(tb.ToolbarReference);
                    //Look in main CUI since we support referencing of toolbars and commands for flyouts
                    //Classic UI previously did not support this.
                    if (tbar == null)
                        tbar = Document.MainCuiFile.MenuGroup.Toolbars.FindToolbarWithAlias(tb.ToolbarReference);

                    RibbonItem item = null;
                    if (tbar != null)
                    {
                        foreach (ToolbarItemBase titem in tbar.ToolbarItems)
                        {
                            // Nested items are cloned with bFromToolbar true, so any flyout inside
                            // them is looked up as a toolbar. Items that cannot be converted come
                            // back as null and are skipped.
                            item = CloneToolbarOrDashBoardItem(titem, btn, true);
                            if (item == null)
                                continue;
                            btn.Items.Add(item);

                            // The split button takes both images from the first converted command
                            // button whose MenuMacroReference is set. After that the images are no
                            // longer null, so later items do not replace them.
                            if (btn.SmallImage == null && btn.LargeImage == null)
                            {
                                RibbonCommandButton commandButton = item as RibbonCommandButton;
                                if (commandButton != null)
                                {
                                    MenuMacro mm = commandButton.MenuMacroReference;
                                    if (mm != null)
                                    {
                                        btn.LargeImage = mm.macro.LargeImage;
                                        btn.SmallImage = mm.macro.SmallImage;
                                    }
                                }
                            }
                        }
                    }
                }
                else
                {
                    // In the dashboard case the flyout names a tool panel, and each item in it is
                    // converted the same way as in the toolbar case.
                    ToolPanel tpl = mCUIFile.MenuGroup.ToolPanels.FindToolPanelWithAlias(tb.ToolbarReference);
                    //Look in main CUI since we support referencing of toolbars and commands for flyouts
                    //Classic UI previously did not support this.
                    if (tpl == null)
                        tpl = Document.MainCuiFile.MenuGroup.ToolPanels.FindToolPanelWithAlias(tb.ToolbarReference);

                    RibbonItem item = null;
                    if (tpl != null)
                    {
                        foreach (ToolbarItemBase titem in tpl.ToolbarItems)
                        {
                            // Nested items are converted with bFromToolbar true, as in the toolbar
                            // case.
                            item = CloneToolbarOrDashBoardItem(titem, btn, true);
                            if (item == null)
                                continue;
                            btn.Items.Add(item);

                            if (btn.SmallImage == null && btn.LargeImage == null)
                            {
                                RibbonCommandButton commandButton = item as RibbonCommandButton;
                                if (commandButton != null)
                                {
                                    MenuMacro mm = commandButton.MenuMacroReference;
                                    if (mm != null)
                                    {
                                        btn.LargeImage = mm.macro.LargeImage;
                                        btn.SmallImage = mm.macro.SmallImage;
                                    }
                                }
                            }
                        } // foreach
                    }
                }
                // If the referenced toolbar or tool panel is not found, the split button is still
                // returned, with no items.
                newItem = btn;
            }
            else if (tib is ToolbarControl)
            {
                // Ribbon controls get both their text and their Id from the string for the control
                // type.
                ToolbarControl tb = tib as ToolbarControl;
                RibbonControl btn = new RibbonControl(parent);
                btn.Text = CommandList.GetStringForControlType(tb.ControlType);
                btn.Id = CommandList.GetStringForControlType(tb.ControlType);
                newItem = btn;
            }
            return newItem;
        }

        /// <summary>
        /// Builds a new ribbon panel from a dropped toolbar node, or returns null when the user
        /// cancels the nested-flyout dialog. The source must be a CUIToolbarNode.
        /// </summary>
        internal RibbonPanelSource CloneFromToolbar(CUITreeNode sourceNode)
        {
            CUIToolbarNode tbNode = sourceNode as CUIToolbarNode;
            Toolbar tb = tbNode.Tag as Toolbar;
            RibbonItem newItem = null;

            //Check for nested flyouts and if detected prevent cloning
            bool hasItemsToBeCloned = false;
            // Looks one level down: a flyout whose referenced toolbar itself contains a flyout
            // triggers the dialog. Flyouts whose toolbar cannot be found are ignored.
            foreach (ToolbarItemBase tibNested in tbNode.Toolbar.ToolbarItems)
            {
                if (tibNested is ToolbarFlyout)
                {
                    ToolbarFlyout tf = tibNested as ToolbarFlyout;
                    Toolbar tb1 = mCUIFile.MenuGroup.Toolbars.FindToolbarWithAlias(tf.ToolbarReference);
                    //Look in main CUI since we support referencing of toolbars and commands for flyouts
                    //Classic UI previously did not support this.
                    if (tb1 == null)
                        tb1 = Document.MainCuiFile.MenuGroup.Toolbars.FindToolbarWithAlias(tf.ToolbarReference);
                    if (tb1 == null)
                        continue;
                    foreach (ToolbarItemBase tib1 in tb1.ToolbarItems)
                    {
                        if (tib1 is ToolbarFlyout)
                        {
                            hasItemsToBeCloned = true;
                            break;
                        }
                    }
                }
            }

            if (hasItemsToBeCloned)
            {
                int modalResult = 0;
                TaskDialog td = TaskDialog.CreateFromFile(Autodesk.AutoCAD.Internal.QuadatorTaskDialogs.Source(), "CUI.CannotCopyNestedToolbarFlyouts", null);
                int OK = 1001;
                modalResult = td.Show(MainForm.mainTab.Handle);
                // Any dialog result other than the value held in OK cancels before the panel is
                // created, so nothing is added to the file.
                if (modalResult != OK)
                    return null;
            }
            
            // The panel is added to the file's panel sources before its rows are filled, and both
            // Text and Name come from the toolbar name.
            RibbonPanelSource panel = new RibbonPanelSource(CUIFile.MenuGroup.RibbonRoot);
            panel.Text = panel.Name = tb.Name;
            CUIFile.MenuGroup.RibbonRoot.RibbonPanelSources.Add(panel);

            int toolbarSize = tbNode.Toolbar.ToolbarItems.Count;

            // designedRows is the number of items in the first row, not a row count. Items are
            // always split over two rows. Example: 5 items gives (5+1)/2 = 3, so row one takes
            // items 0 to 2 and row two takes items 3 and 4. An empty toolbar gives two empty rows.
            int designedRows = (toolbarSize + 1) / 2;
            int actualRows = 2;
            int idx = 0;
            // idx is not reset between rows, so the second row continues where the first stopped
            // and ends at the last item.
            for (int i = 0, exclusiveIndex = designedRows; i < actualRows; i++)
            {
                if (i == 1)
                    exclusiveIndex = toolbarSize;
                RibbonRow row = new RibbonRow(panel);
                for (; idx < exclusiveIndex; idx++)
                {
                    ToolbarItemBase titem = tbNode.Toolbar.ToolbarItems[idx];
                    newItem = CloneToolbarOrDashBoardItem(titem, row, true);
                    if (newItem != null)
                        row.Items.Add(newItem);
                }
                panel.Items.Add(row);
            }
            // A panel break always follows the two rows.
            RibbonPanelBreak pb = new RibbonPanelBreak(panel);
            panel.Items.Add(pb);

            return panel;
        }

        /// <summary>
        /// Builds a new ribbon panel from a dashboard panel. Upper tool panel rows go before a
        /// panel break and lower tool panel rows after it. The source must be a CUIPanelNode.
        /// </summary>
        internal RibbonPanelSource CloneFromDashboard(CUITreeNode sourceNode)
        {
            CUIPanelNode tbNode = sourceNode as CUIPanelNode;
            Panel tb = tbNode.Tag as Panel;
            RibbonPanelSource panel = new RibbonPanelSource(CUIFile.MenuGroup.RibbonRoot);
            panel.Text = panel.Name = tb.Name;
            CUIFile.MenuGroup.RibbonRoot.RibbonPanelSources.Add(panel);

            if (tbNode.Panel.UpperToolPanel != null)
            {
                int designedRows = tbNode.Panel.UpperToolPanel.Rows;
                int toolbarSize = tbNode.Panel.UpperToolPanel.ToolbarItems.Count;
                int idx = 0;
                // Rows are filled in order from one running index, and a row-break button ends the
                // current row. Example: items A, B, break, C with Rows 2 gives rows [A, B] and
                // [C]. Extra rows come out empty, and items beyond the last row are not copied.
                for (int i = 0; i < designedRows; i++)
                {
                    RibbonRow row = new RibbonRow(panel);
                    for (; idx < toolbarSize; idx++)
                    {
                        ToolbarItemBase titem = tbNode.Panel.UpperToolPanel.ToolbarItems[idx];
                        ToolbarButton tBtnItem = titem as ToolbarButton;
                        if (tBtnItem != null && tBtnItem.IsRowBreak == true)
                        {
                            // The loop increment is skipped by break, so idx is advanced here to
                            // step past the row-break button and keep it out of the next row.
                            idx++;
                            break;
                        }

                        // bFromToolbar is false, so top-level flyouts in a dashboard are looked up
                        // among tool panels.
                        RibbonItem newItem = CloneToolbarOrDashBoardItem(titem, row, false);
                        if (newItem != null)
                            row.Items.Add(newItem);
                    }
                    panel.Items.Add(row);
                }
            }
            // The break is added even when there is no upper tool panel, so the panel can start
            // with it.
            RibbonPanelBreak pb = new RibbonPanelBreak(panel);
            panel.Items.Add(pb);

            // The lower tool panel is split into rows the same way as the upper one.
            if (tbNode.Panel.LowerToolPanel != null)
            {
                int designedRows = tbNode.Panel.LowerToolPanel.Rows;
                int toolbarSize = tbNode.Panel.LowerToolPanel.ToolbarItems.Count;
                int idx = 0;
                for (int i = 0; i < designedRows; i++)
                {
                    RibbonRow row = new RibbonRow(panel);
                    for (; idx < toolbarSize; idx++)
                    {
                        ToolbarItemBase titem = tbNode.Panel.LowerToolPanel.ToolbarItems[idx];
                        ToolbarButton tBtnItem = titem as ToolbarButton;
                        if (tBtnItem != null && tBtnItem.IsRowBreak == true)
                        {
                            idx++;
                            break;
                        }

                        RibbonItem newItem = CloneToolbarOrDashBoardItem(titem, row, false);
                        if (newItem != null)
                            row.Items.Add(newItem);
                    }
                    panel.Items.Add(row);
                }
            }
            return panel;
        }

        /// <summary>
        /// Turns a dropped panel source, toolbar or dashboard panel into a panel source in this
        /// file and returns it, or null when nothing was made or the replace target was not found.
        /// </summary>
        internal override Object OnCloneNode(CUITreeNode sourceNode, CUITreeNode nodeOver, MSTreeview.NodeOverMode noMode, ref MacroCloneAction mAction, ref ContainerCloneAction cAction)
        {
            RibbonPanelSource cloneNode = null;

            if (sourceNode is CUIRibbonPanelSourceNode)
            {
                CUIRibbonPanelSourceNode panelNode = sourceNode as CUIRibbonPanelSourceNode;
                RibbonPanelSource panelSrc = panelNode.PanelSource;
                String keyStr = null;

                RibbonPanelSourceCollection panels = mCUIFile.MenuGroup.RibbonRoot.RibbonPanelSources;
                // A clash is judged by the source panel's Text alone, and cAction decides what
                // happens on a clash.
                bool isTextFree = panels.IsTextFree(panelSrc.Text);
                if (!isTextFree)
                {
                    // On NOTIFY the clash is reported by throwing, and nothing is added.
                    if (cAction == ContainerCloneAction.NOTIFY)
                    {
                        throw new DuplicateContainerException(keyStr);
                    }
                    else if (cAction == ContainerCloneAction.RENAME)
                    {
                        // On RENAME a counter is appended until the name is free both by
                        // IsTextFree and by text lookup. Example: "Draw" is tried as the CopyOf
                        // prefix plus "Draw", then with "1", then "2", and so on, with the counter
                        // added straight after the text.
                        int i = 0;
                        String strCopy = LocalAPIResources.GetString("CSTW_CopyOf") + sourceNode.Text.ToString();
                        while (panels.IsTextFree(strCopy) == false || panels.FindRibbonPanelWithText(strCopy) != null)
                        {
                            i++;
                            strCopy = LocalAPIResources.GetString("CSTW_CopyOf") + sourceNode.Text.ToString() + i.ToString();
                        }

                        cloneNode = new RibbonPanelSource(CUIFile.MenuGroup.RibbonRoot);
                        cloneNode.CopyFrom(panelSrc);
                        cloneNode.Name = strCopy;
                        cloneNode.Text = strCopy;

                        CUIRibbonPanelSourceNode newNode = new CUIRibbonPanelSourceNode(cloneNode, CUIFile);
                        CUIFile.MenuGroup.RibbonRoot.RibbonPanelSources.Add(cloneNode);

                        // The renamed copy is added to the collection and as a child node without
                        // populating that node's children.
                        Nodes.Add(newNode);
                    }
                    else if (cAction == ContainerCloneAction.REPLACE)
                    {
                        // On REPLACE no new panel is made: the existing panel whose text equals
                        // the source node's label is overwritten by the source. If none is found,
                        // null is returned. Any other action on a clash does nothing.
                        if (cloneNode == null)
                            cloneNode = panels.FindRibbonPanelWithText(sourceNode.Text.ToString());

                        if (cloneNode != null)
                            cloneNode.CopyFrom(panelSrc);
                    }
                }
                else
                {
                    // Clone an existing panel from one file to another
                    cloneNode = new RibbonPanelSource(CUIFile.MenuGroup.RibbonRoot);
                    cloneNode.CopyFrom(panelSrc);
                    CUIRibbonPanelSourceNode newNode = new CUIRibbonPanelSourceNode(cloneNode, CUIFile);
                    CUIFile.MenuGroup.RibbonRoot.RibbonPanelSources.Add(cloneNode);
                    String copyOfText = LocalResources.GetString("TV_CopyOf");
                    // Only a copy within the same file is given the "TV_CopyOf" format. If the
                    // copied Name is empty, it takes the formatted Text. A copy from another file
                    // keeps its original text.
                    if (sourceNode.CUIFile == CUIFile) // same file
                    {
                        cloneNode.Text = String.Format(copyOfText, cloneNode.Text);
                        if (!String.IsNullOrEmpty(cloneNode.Name))
                        {
                            cloneNode.Name = String.Format(copyOfText, cloneNode.Name);
                        }
                        else
                        {
                            cloneNode.Name = cloneNode.Text;
                        }
                    }
                    // The node label is the panel's Name, set after any renaming.
                    newNode.Text = cloneNode.Name;
                    Nodes.Add(newNode);
                }
            }
            else if (sourceNode is CUIToolbarNode)
            {
                // The toolbar or dashboard conversion has already added the panel to the
                // collection, so only a node is created here. A null result, such as a cancelled
                // dialog, adds no node.
                cloneNode = CloneFromToolbar(sourceNode);
                if (cloneNode != null)
                {
                    CUIRibbonPanelSourceNode newNode = new CUIRibbonPanelSourceNode(cloneNode, CUIFile);
                    Nodes.Add(newNode);
                }
            }
            else if ( sourceNode is CUIPanelNode)
            {
                cloneNode = CloneFromDashboard(sourceNode);
                if (cloneNode != null)
                {
                    CUIRibbonPanelSourceNode newNode = new CUIRibbonPanelSourceNode(cloneNode, CUIFile);
                    Nodes.Add(newNode);
                }
            }
            // Every path that does not throw marks the panel collection modified, even when
            // nothing was cloned.
            CUIFile.MenuGroup.SetModifiedItems(MenuGroup.ItemsCollection.RibbonPanels);
            return cloneNode;
        }

        /// <summary>
        /// Reorders the underlying panel collection to match the drop, then rebuilds all children
        /// from it instead of moving tree nodes.
        /// </summary>
        internal override TreeNodeCollection OnReorderingNodes(System.Collections.ArrayList nodes, TreeNode insertionNode, bool insertAfter)
        {
            ReOrderingNodes(PanelSources, nodes, insertionNode, insertAfter);
            rePopulateChildNodes();
            CUIFile.MenuGroup.SetModifiedItems(MenuGroup.ItemsCollection.RibbonPanels);
            return Nodes;
        }

        /// <summary>
        /// Adds a separator, a "CM_NewPanel" edit item and the duplicate, copy and paste items, in
        /// that order.
        /// </summary>
        protected override void addContextMenuItems(ContextMenu cm)
        {
            addMenuItemSeparator(cm);
            addEditMenuItem(cm, "CM_NewPanel", new System.EventHandler(cm_NewRibbonPanel_Click));
            addContextMenuDuplicateCopyPaste(cm);
        }

        /// <summary>
        /// Panel source nodes and toolbar nodes can be dropped here as children. Other source types
        /// are handled by OnCloneNode as well.
        /// </summary>
        public static DropPlayloadType[] AllowedDragDropPayLoadTypes = new DropPlayloadType[]
{new DropPlayloadType(typeof(CUIRibbonPanelSourceNode), AllowedDropType.Child), new DropPlayloadType(typeof(CUIToolbarNode), AllowedDropType.Child)};
    }
}
