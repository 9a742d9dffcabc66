/*
 * Builds and keeps in sync the survey tree, toolbar states and data-store combo of the panel from
 * the active survey engine, and handles the exclusive-display toggle, COGO menu commands, the data
 * menu, new data-store creation and the open-file dialog callbacks. RefreshUIElement clears the
 * tree and rebuilds it as data store root, then sorted projects, each with its point groups and
 * then its sorted surveys and their point groups. Each Add*ToTree helper restores its node's
 * expand state from the "NodeState" extended property, which SetNodeState writes when the user
 * expands or collapses a node. Whenever code changes the tree, the expand, collapse and check
 * handlers are detached first and reattached in a finally block, so programmatic changes don't
 * re-enter them. ActiveSurveyEngine is the shared state: combo selection and data-store creation
 * replace it, and then RefreshUIElement and RefreshDataStoresCombo resync the panel.
 */
#pragma warning disable 1591
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using static Autodesk.Gis.Map.Shared.NativeMethods;
using Autodesk.Gis.Map.Survey.Resources;
using Autodesk.Gis.Map.Survey.ImportExport;
using Autodesk.Gis.Map.Survey.UI.Utils;
using Autodesk.Gis.Map.Survey.UI.Controls;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.Gis.Map.UI;
using Autodesk.Gis.Map.Shared;
using Autodesk.Gis.Map.Shared.Controls;
namespace Autodesk.Gis.Map.Survey.UI.Controls
{
    /// <summary>
    /// This class refreshes the UI of Survey UI Manager panel 
    /// and implements user interaction
    /// </summary>
    public partial class SurveyManagerPanel : UserControl
    {
        /// <summary>
        /// Sets  survey tree node state
        /// </summary>
        /// <param name="node">surveytree node</param>
        /// <param name="expand">expand state</param>
        private void SetNodeState(TreeNode node, bool expand)
        {
            // A null node is ignored, so callers can pass e.Node straight from a tree event.
            if (node == null)
            {
                return;
            }
            // The Tag is the SurveyTreeElement set when the node was built; the state is stored on
            // its base object rather than on the node, so it survives RefreshUIElement clearing
            // and rebuilding the whole tree.
            SurveyTreeElement element = node.Tag as SurveyTreeElement;
            switch (element.Type)
            {
                case SurveyObjectType.SurveyDataStore:
                    // Data store nodes, the root and its ungrouped-points child, are built with a
                    // null base object, so their state goes on the active engine itself;
                    // RefreshUIElement reads it back for the root node.
                    if (element.BaseObject == null)
                    {
                        ActiveSurveyEngine.SetExtendedProperty("NodeState", expand);
                    }
                    break;
                // For projects, surveys and point groups the cast result is checked, so a node
                // whose base object is missing or of another type stores nothing; node types
                // without a case are also ignored.
                case SurveyObjectType.SurveyProject:
                    SurveyProject prj = element.BaseObject as SurveyProject;
                    if (prj != null)
                    {
                        prj.SetExtendedProperty("NodeState", expand);
                    }
                    break;
                case SurveyObjectType.Survey:
                    Survey sv = element.BaseObject as Survey;
                    if (sv != null)
                    {
                        sv.SetExtendedProperty("NodeState", expand);
                    }
                    break;
                // Child nodes tagged with a point group, such as the points node under a group or
                // an unclassified-points node, write to that group's property too.
                case SurveyObjectType.PointGroup:
                    SurveyPointGroup grp = element.BaseObject as SurveyPointGroup;
                    if (grp != null)
                    {
                        grp.SetExtendedProperty("NodeState", expand);
                    }
                    break;
            }
        }
        /// <summary>
        /// After expand event handler - call only if any of the children is clicked
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">TreeViewEventArgs</param>
        private void trSurvey_AfterExpand(object sender, TreeViewEventArgs e)
        {
            // Only CheckTreeNode nodes are tracked, and without an active engine there is nowhere
            // to store the state.
            CheckTreeNode node = e.Node as CheckTreeNode;
            if (node == null || ActiveSurveyEngine == null)
            {
                return;
            }
            //Update the Basesurveytool's property for expand state
            SetNodeState(node, true);

            // Both handlers are detached while ResetChildrenState runs, so any expand or collapse
            // it causes on descendants does not re-enter these handlers and get saved through
            // SetNodeState as a user choice; they are reattached right after.
            trSurvey.AfterCollapse -= trSurvey_AfterCollapse;
            trSurvey.AfterExpand -= trSurvey_AfterExpand;

            ResetChildrenState(node);

            trSurvey.AfterCollapse += trSurvey_AfterCollapse;
            trSurvey.AfterExpand += trSurvey_AfterExpand;
        }

        /// <summary>
        /// After collapse event handler - call only if any of the children is clicked
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">TreeViewEventArgs</param>
        private void trSurvey_AfterCollapse(object sender, TreeViewEventArgs e)
        {
            CheckTreeNode node = e.Node as CheckTreeNode;
            if (node == null || ActiveSurveyEngine == null)
            {
                return;
            }
            // Collapsing only records false; unlike expanding, the children are left untouched.
            SetNodeState(node, false);
        }

        /// <summary>
        /// Handler for lost focus event
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">event args</param>
        private void trSurvey_LostFocus(object sender, EventArgs e)
        {
            // When the tree loses focus the tooltip is closed and the table tool is disabled.
            CloseToolTip(true);
            tsTable.Enabled = false;
        }

        /// <summary>
        /// Refreshes the UI element stucture based on active Basesurveytool object
        /// </summary>
        /// <returns>true/false</returns>
        public bool ForceRefresh()
        {
            return true;
        }
        /// <summary>
        /// Replaces the background color of navigate to and survey component
        /// to the specified color
        /// </summary>
        public Color ThemePanelColor
        {
            // The panel's back color is the source of truth; the setter copies it to the options
            // toolbar and the tree.
            get { return this.BackColor; }
            set
            {
                // Layout is suspended so the three color changes are applied in one layout pass.
                this.SuspendLayout();
                BackColor = value;
                this.tsbOptions.ThemeColor = value;
                this.trSurvey.ThemeColor = value;
                this.ResumeLayout();
            }
        }
        /// <summary>
        /// Refreshes the whole UI, also repopulates the combobox list
        /// This should not be used when it is just required to refresh the elements only
        /// Use this only when new table is added or a table is removed or the state of all the objects need to be chaned
        /// Due to the above reasons this method is under control of only this class so that the extenal modules cant
        /// mess up
        /// </summary>
        private void RefreshUI()
        {
            // RefreshUI can be called off the UI thread; Invoke runs the same method synchronously
            // on the UI thread, and the return keeps the work from running a second time on the
            // calling thread.
            if (this.InvokeRequired)
            {
                LocalOnMessageRefreshUIDelegate refreshDelegate = new LocalOnMessageRefreshUIDelegate(this.RefreshUI);
                this.Invoke(refreshDelegate);
                return;
            }
            // The tree and toolbar states are rebuilt first, then the combo list is refilled and
            // reselected.
            RefreshUIElement();
            RefreshDataStoresCombo();
        }
        /// <summary>
        /// Adds the survey project to tree using the parent node
        /// </summary>
        /// <param name="parentNode">parent node to which the project hnode to be added</param>
        /// <param name="project">survey project that will be added</param>
        /// <returns> survey tree node object</returns>
        private TreeNode AddProjectToTree(TreeNode parentNode, SurveyProject project)
        {
            // The Tag keeps the project itself so context-menu actions and SetNodeState can reach
            // it from the node.
            CheckTreeNode projectNode = new CheckTreeNode(project.Name, (int)SurveyImageList.SurveyProject, (int)SurveyImageList.SurveyProject);
            //this is the base object for other ones, so keep a reference of this object in the tag
            projectNode.Tag = new SurveyTreeElement(project, SurveyObjectType.SurveyProject);
            // enableCheckBoxes is set by RefreshUIElement before any node is built; check boxes
            // appear only when the engine has a survey layer.
            projectNode.CheckboxVisible = enableCheckBoxes;
            projectNode.IsContainer = enableCheckBoxes;
            projectNode.ContextMenuStrip = cmsRightClick;
            parentNode.Nodes.Add(projectNode);

            // Every project gets a fixed unclassified-points child tagged with the project's
            // UnclassifiedPointGroup and the extra true flag that the other points child nodes
            // also carry.
            SurveyPointGroup unclassifiedGrp = project.UnclassifiedPointGroup;
            CheckTreeNode unclassifiedNode = new CheckTreeNode(LocalizedStrings.GetString("TrUnclassifiedPoints"), (int)SurveyImageList.SurveyPoint, (int)SurveyImageList.SurveyPoint);
            unclassifiedNode.CheckboxVisible = enableCheckBoxes;
            unclassifiedNode.IsContainer = enableCheckBoxes;
            unclassifiedNode.Tag = new SurveyTreeElement(unclassifiedGrp, SurveyObjectType.PointGroup, true);
            unclassifiedNode.ContextMenuStrip = cmsRightClick;
            // The NoPoints image replaces the SurveyPoint image passed to the constructor for both
            // normal and selected states.
            unclassifiedNode.ImageIndex = (int)SurveyImageList.NoPoints;
            unclassifiedNode.SelectedImageIndex = (int)SurveyImageList.NoPoints;
            projectNode.Nodes.Add(unclassifiedNode);
            // Checked is set after the node joins the tree; a null group shows as checked, e.g.
            // unclassifiedGrp null gives Checked = true.
            unclassifiedNode.Checked = unclassifiedGrp != null ? unclassifiedGrp.Visible : true;

            // A missing NodeState means the user never collapsed it, so new projects open
            // expanded; only a stored false collapses. Expanding here happens while
            // RefreshUIElement has the expand handler detached, so nothing is written back.
            object expproperty = project.GetExtendedProperty("NodeState");
            if (expproperty == null || (bool)expproperty)
            {
                projectNode.Expand();
            }
            else
            {
                projectNode.Collapse();
            }
            return projectNode;
        }

        /// <summary>
        /// Add a create survey to the tree - this is called when a scan command has been executed
        /// </summary>
        /// <param name="survey">the survey object to be added</param>
        private TreeNode AddSurveyToTree(TreeNode parentNode, Survey survey)
        {
            // Built the same way as a project node: survey node, unclassified-points child with
            // the NoPoints image, then expand state from NodeState.
            CheckTreeNode surveyNode = new CheckTreeNode(survey.Name, (int)SurveyImageList.Survey, (int)SurveyImageList.Survey);
            surveyNode.CheckboxVisible = enableCheckBoxes;
            surveyNode.IsContainer = enableCheckBoxes;
            surveyNode.Tag = new SurveyTreeElement(survey, SurveyObjectType.Survey);
            surveyNode.ContextMenuStrip = cmsRightClick;
            parentNode.Nodes.Add(surveyNode);

            SurveyPointGroup unclassifiedGrp = survey.UnclassifiedPointGroup;
            CheckTreeNode unclassifiedNode = new CheckTreeNode(LocalizedStrings.GetString("TrUnclassifiedPoints"), (int)SurveyImageList.SurveyPoint, (int)SurveyImageList.SurveyPoint);
            unclassifiedNode.CheckboxVisible = enableCheckBoxes;
            unclassifiedNode.IsContainer = enableCheckBoxes;
            unclassifiedNode.Tag = new SurveyTreeElement(unclassifiedGrp, SurveyObjectType.PointGroup, true);
            unclassifiedNode.ContextMenuStrip = cmsRightClick;
            unclassifiedNode.ImageIndex = (int)SurveyImageList.NoPoints;
            unclassifiedNode.SelectedImageIndex = (int)SurveyImageList.NoPoints;
            surveyNode.Nodes.Add(unclassifiedNode);
            // A survey without an unclassified group shows its unclassified node as checked.
            unclassifiedNode.Checked = unclassifiedGrp != null ? unclassifiedGrp.Visible : true;

            // Null means expanded by default; a stored false collapses the survey node.
            object expproperty = survey.GetExtendedProperty("NodeState");
            if (expproperty == null || (bool)expproperty)
            {
                surveyNode.Expand();
            }
            else
            {
                surveyNode.Collapse();
            }
            return surveyNode;
        }

        /// <summary>
        /// Adds the point group to tree
        /// </summary>
        /// <param name="parentNode">parent tree node</param>
        /// <param name="pointGroup">survey pointgroup object</param>
        /// <returns> survey tree node</returns>
        private TreeNode AddPointGroupToTree(TreeNode parentNode, SurveyPointGroup pointGroup)
        {
            // Named after the group and tagged with it, so its check box maps to the group's
            // visibility.
            CheckTreeNode pNode = new CheckTreeNode(pointGroup.Name, (int)SurveyImageList.ReducedPoint, (int)SurveyImageList.ReducedPoint);
            pNode.CheckboxVisible = enableCheckBoxes;
            pNode.IsContainer = enableCheckBoxes;
            pNode.Tag = new SurveyTreeElement(pointGroup, SurveyObjectType.PointGroup);
            pNode.ContextMenuStrip = cmsRightClick;
            parentNode.Nodes.Add(pNode);

            // The points child is tagged with the same group plus the true flag; unlike the other
            // children, its check box and container settings are left at their defaults.
            CheckTreeNode nPointNode = new CheckTreeNode(LocalizedStrings.GetString("TrPoints"), (int)SurveyImageList.SurveyPoint, (int)SurveyImageList.SurveyPoint);
            nPointNode.Tag = new SurveyTreeElement(pointGroup, SurveyObjectType.PointGroup, true);
            nPointNode.ContextMenuStrip = cmsRightClick;
            pNode.Nodes.Add(nPointNode);
            // Checked comes straight from pointGroup.Visible and is set after the child exists.
            pNode.Checked = pointGroup.Visible;

            // Same rule as for projects and surveys: no stored state means expanded.
            object expproperty = pointGroup.GetExtendedProperty("NodeState");
            if (expproperty == null || (bool)expproperty)
            {
                pNode.Expand();
            }
            else
            {
                pNode.Collapse();
            }

            return pNode;
        }

        /// <summary>
        /// Add PointGroups To Tree
        /// </summary>
        /// <param name="parentNode">parent tree node</param>
        /// <param name="pointGroupColl">survey pointGroup Collection</param>
        private void AddPointGroupsToTree(TreeNode parentNode, SurveyPointGroupCollection pointGroupColl)
        {
            // Groups whose name column is null are left out; e.g. a collection of three groups
            // with one unnamed group gives two nodes.
            List<SurveyPointGroup> pointGroupList = new List<SurveyPointGroup>();
            foreach (SurveyPointGroup pointGroup in pointGroupColl)
            {
                if (!pointGroup.IsNull(SurveyEngine.OBJECT_NAME_COL_NAME))
                {
                    pointGroupList.Add(pointGroup);
                }
            }
            // Nothing to add when every group was filtered out, so the sort is skipped.
            if (pointGroupList.Count == 0)
            {
                return;
            }
            // Groups are sorted with SvPointGroupComparer, so they appear under the parent in that
            // order after any nodes already there, such as the unclassified-points node.
            pointGroupList.Sort(new SvPointGroupComparer());
            foreach (SurveyPointGroup pointGroup in pointGroupList)
            {
                if (!pointGroup.IsNull(SurveyEngine.OBJECT_NAME_COL_NAME))
                {
                    AddPointGroupToTree(parentNode, pointGroup);
                }
            }
        }

        /// <summary>
        /// Refreshes the list of tables in the combo box
        /// </summary>
        internal void RefreshDataStoresCombo()
        {
            // The list is emptied and the selection cleared first, so with no active engine the
            // combo is left blank.
            cboDataStore.Items.Clear();
            cboDataStore.SelectedIndex = -1;
            if (ActiveSurveyEngine == null)
            {
                return;
            }
            int selectedIndex = -1;
            // One entry per engine in surveyIo, keyed by its feature source name and shown with
            // its survey label; the active engine is found by name. E.g. engines A, B, C with B
            // active gives selectedIndex 1.
            foreach (SurveyEngine surveyEngine in surveyIo)
            {
                string name = surveyEngine.FeatureSourceId.Name;
                cboDataStore.Items.Add(new SurveyDataStoreComboboxItem(name, surveyEngine.SurveyLabel));
                if(ActiveSurveyEngine != null && ActiveSurveyEngine.FeatureSourceId.Name.Equals(name))
                {
                    selectedIndex = cboDataStore.Items.Count - 1;
                }
            }
            // Setting SelectedItem raises SelectedIndexChanged; since the item matches the active
            // engine the handler does not rebuild the tree, but unless cboDataStore.Tag is true it
            // reapplies DisplayExclusive when exclusive display is on.
            if (ActiveSurveyEngine != null)
                cboDataStore.SelectedItem = cboDataStore.Items[selectedIndex];
        }

        /// <summary>
        /// Refreshes the Survey  UI elements like buttons, treeview, combobox list
        /// and their states
        /// This method is called after an object is added or removed from the treeview
        /// or from the List
        /// No redrawing is done for any image
        /// </summary>
        private void RefreshUIElement()
        {
            // Layout is suspended here and resumed on both the early-return path and in the
            // finally block.
            trSurvey.SuspendLayout();

            #region Reset
            // The whole tree is discarded; expand state survives only through the NodeState
            // properties read back by the helpers.
            trSurvey.Nodes.Clear();

            // All engine-dependent tools start disabled and unchecked; the code below re-enables
            // only those the active engine supports.
            this.tsEdit.Enabled = false;
            this.tsTools.Enabled = false;
            tsmrZoomTo.Enabled = false;
            tsmBulkCopy.Enabled = false;
            tsmrExportPoints.Enabled = false;


            tsEdit.CheckState = CheckState.Unchecked;

            // With no engine the display toggle is cleared and disabled, and the static
            // ExclusiveVisible flag on SurveyEngine is reset, which affects every engine.
            if (ActiveSurveyEngine == null)
            {
                tsDisplay.CheckState = CheckState.Unchecked;
                tsDisplay.Enabled = false;

                SurveyEngine.ExclusiveVisible = false;
                trSurvey.ResumeLayout();
                return;
            }
            #endregion

            #region SurveUI active

            // Zoom, export and bulk copy need the engine's survey layer.
            tsmrZoomTo.Enabled = (ActiveSurveyEngine.SurveyLayer != null);
            tsmrExportPoints.Enabled = (ActiveSurveyEngine.SurveyLayer != null);
            tsmBulkCopy.Enabled = (ActiveSurveyEngine.SurveyLayer != null);

            // Editing needs both a writable data store and a survey layer.
            tsEdit.Enabled = !ActiveSurveyEngine.IsReadOnlySurveyDataStore()
                && (ActiveSurveyEngine.SurveyLayer != null);

            // The edit button mirrors DirectUpdateMode, and is only touched when enabled and out
            // of step; when disabled it keeps the Unchecked state set above.
            CheckState chState = IsDirectUpdateAllowed ? CheckState.Checked : CheckState.Unchecked;
            if (tsEdit.Enabled && chState != tsEdit.CheckState)
            {
                tsEdit.CheckState = chState;
            }

            // Must be set before any node is created, because every Add*ToTree helper reads
            // enableCheckBoxes.
            this.enableCheckBoxes = ActiveSurveyEngine.SurveyLayer != null;
            this.tsTools.Enabled = true;
            this.tsDisplay.Enabled = true;
            // The display button reflects the shared static ExclusiveVisible flag, not a
            // per-engine value.
            tsDisplay.CheckState = SurveyEngine.ExclusiveVisible ? CheckState.Checked : CheckState.Unchecked;

            #region TreeView Update
            // Detached so building, checking and expanding nodes below does not run the tree
            // handlers; the finally block reattaches them even if building fails.
            trSurvey.AfterCollapse -= trSurvey_AfterCollapse;
            trSurvey.AfterExpand -= trSurvey_AfterExpand;
            trSurvey.AfterCheck -= trSurvey_AfterCheck;

            try
            {
                // BeginUpdate stops the tree from repainting per node until EndUpdate in the
                // finally block.
                trSurvey.BeginUpdate();

                //Create dataStores node
                CheckTreeNode surveyDataStores = new CheckTreeNode(LocalizedStrings.GetString("TrSurveyDatastore"), (int)SurveyImageList.Surveydbs, (int)SurveyImageList.Surveydbs);
                surveyDataStores.CheckboxVisible = enableCheckBoxes;
                surveyDataStores.IsContainer = enableCheckBoxes;
                // The root starts checked and is unchecked further down, after its children exist,
                // when the engine's layer is hidden.
                surveyDataStores.Checked = true;
                surveyDataStores.Tag = new SurveyTreeElement(null, SurveyObjectType.SurveyDataStore);
                surveyDataStores.ContextMenuStrip = cmsRightClick;
                trSurvey.Nodes.Add(surveyDataStores);

                CheckTreeNode ungroupedNode = new CheckTreeNode(LocalizedStrings.GetString("TrUngroupedPoints"), (int)SurveyImageList.SurveyPoint, (int)SurveyImageList.SurveyPoint);
                ungroupedNode.CheckboxVisible = enableCheckBoxes;
                ungroupedNode.IsContainer = enableCheckBoxes;
                // The ungrouped-points node shares the root's type and null base object, plus the
                // true flag, so its expand state is also stored on the engine.
                ungroupedNode.Tag = new SurveyTreeElement(null, SurveyObjectType.SurveyDataStore, true);
                ungroupedNode.ContextMenuStrip = cmsRightClick;
                ungroupedNode.ImageIndex = (int)SurveyImageList.NoPoints;
                ungroupedNode.SelectedImageIndex = (int)SurveyImageList.NoPoints;
                surveyDataStores.Nodes.Add(ungroupedNode);
                // Its check box follows the engine's UngroupedVisible flag.
                ungroupedNode.Checked = ActiveSurveyEngine.UngroupedVisible;

                SurveyProjectCollection projColl = ActiveSurveyEngine.ProjectList;

                // Projects are copied into a list so they can be sorted with SvProjectComparer;
                // under each project, point groups are added before the sorted surveys, so surveys
                // come after the groups.
                List<SurveyProject> sortProjects = new List<SurveyProject>();
                foreach (SurveyProject prj in projColl)
                {
                    sortProjects.Add(prj);
                }
                sortProjects.Sort(new SvProjectComparer());

                foreach (SurveyProject prj in sortProjects)
                {
                    TreeNode projectNode = AddProjectToTree(surveyDataStores, prj);
                    SurveyPointGroupCollection pointGroupColl = prj.PointGroups;
                    // Null or empty group collections are skipped here as well as inside
                    // AddPointGroupsToTree.
                    if (pointGroupColl != null && pointGroupColl.Count != 0)
                    {
                        AddPointGroupsToTree(projectNode, pointGroupColl);
                    }
                    SurveyCollection surveyColl = prj.Surveys;
                    List<Survey> sortSurveys = new List<Survey>();
                    foreach (Survey sv in surveyColl)
                    {
                        sortSurveys.Add(sv);
                    }
                    sortSurveys.Sort(new SvSurveyComparer());
                    foreach (Survey sv in sortSurveys)
                    {
                        TreeNode surveyNode = AddSurveyToTree(projectNode, sv);
                        SurveyPointGroupCollection ppointGroupColl = sv.PointGroups;
                        if (ppointGroupColl != null && ppointGroupColl.Count != 0)
                        {
                            AddPointGroupsToTree(surveyNode, ppointGroupColl);
                        }
                    }
                }

                // Applied after all children are added so the root's final check state reflects
                // the layer's visibility.
                if (!ActiveSurveyEngine.LayerVisible)
                {
                    surveyDataStores.Checked = false;
                }

                // The root's expand state comes from the engine; no stored value means expanded.
                object expproperty = ActiveSurveyEngine.GetExtendedProperty("NodeState");
                if (expproperty == null || (bool)expproperty)
                {
                    surveyDataStores.Expand();
                }
                else
                {
                    surveyDataStores.Collapse();
                }
            }
            finally
            {
                //Unlock the tree from updation
                trSurvey.EndUpdate();
                // Layout resumes only after EndUpdate has released painting.
                trSurvey.ResumeLayout();

                // Handlers are reattached here so they are restored whether or not the rebuild
                // threw.
                trSurvey.AfterCollapse += trSurvey_AfterCollapse;
                trSurvey.AfterExpand += trSurvey_AfterExpand;
                trSurvey.AfterCheck += trSurvey_AfterCheck;
            }
            #endregion

            #endregion

            // The options toolbar is repainted to show the new enabled and checked states.
            tsbOptions.Refresh();
        }
        /// <summary>
        /// Recursive method to set the order of tree nodes in tree
        /// </summary>
        /// <param name="node">CheckTreeNode</param>
        private void RefreshOrderInNode(CheckTreeNode node)
        {
            // A null node or a leaf ends the recursion.
            if (node == null || node.Nodes.Count == 0)
            {
                return;
            }
            else if (node.Nodes.Count == 1)
            {
                // A single child cannot be out of order, so only its subtree is checked.
                RefreshOrderInNode(node.Nodes[0] as CheckTreeNode);
            }
            else
            {

                // The children are copied into an array and sorted with SvTreeNodeComparer;
                // iterating the copy lets nodes be moved inside the live collection during the
                // loop.
                CheckTreeNode[] arrNode = new CheckTreeNode[node.Nodes.Count];
                node.Nodes.CopyTo(arrNode, 0);
                var myTreeNodeComparer = new SvTreeNodeComparer();
                Array.Sort(arrNode, myTreeNodeComparer);
                int index = 0;

                // index is each child's target slot; a child is moved only when it is elsewhere.
                // E.g. [C, A, B] sorts to [A, B, C]: A moves from 1 to 0 giving [A, C, B], B moves
                // from 2 to 1 giving [A, B, C], and C already sits at 2.
                foreach (CheckTreeNode child in arrNode)
                {
                    if (index != child.Index)
                    {
                        node.Nodes.Remove(child);
                        node.Nodes.Insert(index, child);
                    }

                    index++;

                    // Each child's subtree is ordered right after the child is placed.
                    RefreshOrderInNode(child);
                }
            }
        }
        /// <summary>
        /// Recursive method to set the order of tree nodes in tree
        /// </summary>
        private void RefreshOrderInTree()
        {
            // All three tree handlers are detached while nodes are removed and reinserted, and
            // reattached in the finally block.
            trSurvey.AfterCollapse -= trSurvey_AfterCollapse;
            trSurvey.AfterExpand -= trSurvey_AfterExpand;
            trSurvey.AfterCheck -= trSurvey_AfterCheck;

            // Layout and painting are held until every level has been reordered.
            trSurvey.SuspendLayout();
            trSurvey.BeginUpdate();
            try
            {
                //check order recursivly for the root node (always the panel data store node)
                if (trSurvey.Nodes.Count == 1)
                {
                    //check to be sure
                    CheckTreeNode node = trSurvey.Nodes[0] as CheckTreeNode;
                    // Only a single root is reordered, the data store node that RefreshUIElement
                    // builds; an empty tree or one with several roots is left as is.
                    if (node != null)
                    {
                        RefreshOrderInNode(node);
                    }
                }
            }
            finally
            {
                trSurvey.EndUpdate();
                trSurvey.ResumeLayout();

                trSurvey.AfterCollapse += trSurvey_AfterCollapse;
                trSurvey.AfterExpand += trSurvey_AfterExpand;
                trSurvey.AfterCheck += trSurvey_AfterCheck;
            }
        }
        #region Display Exclusive Tool
        /// <summary>
        /// Display Exclusive Tool
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">event args</param>
        private void tsDisplay_Click(object sender, EventArgs e)
        {
            // Without an engine there is nothing to display, so the button is forced back to
            // unchecked.
            if (ActiveSurveyEngine == null)
            {
                tsDisplay.CheckState = CheckState.Unchecked;
                return;
            }
            // Any running command is cancelled before the display mode changes.
            QuadatorSurveyCommands.CancelCurrentQuadatorCommand();
            // ExclusiveVisible is static on SurveyEngine, so toggling it here switches the mode
            // for all engines.
            SurveyEngine.ExclusiveVisible = !SurveyEngine.ExclusiveVisible;

            bool isChecked = SurveyEngine.ExclusiveVisible;
            tsDisplay.CheckState = isChecked ? CheckState.Checked : CheckState.Unchecked;
            // Only switching on calls DisplayExclusive for the active engine; switching off just
            // clears the flag and the button.
            if (isChecked)
            {
                SurveyEngine.DisplayExclusive(this.ActiveSurveyEngine);
            }
        }
        #endregion

        #region SURVEY DS Button events

        /// <summary>
        /// Returns if the direct update allowed.
        /// </summary>
        private bool IsDirectUpdateAllowed
        {
            get
            {
                // False when there is no active engine, so callers need no separate null check.
                return ActiveSurveyEngine != null && ActiveSurveyEngine.DirectUpdateMode;
            }
        }

        /// <summary>
        /// Handles the change of selection on the dropdown. for changing the drawing session selected
        /// </summary>
        private void cboDataStore_SelectedIndexChanged(object sender, EventArgs e)
        {
            // A true bool in cboDataStore.Tag suppresses this handler so selection changes made by
            // code are ignored.
            if (cboDataStore.Tag != null && (bool)cboDataStore.Tag)
            {
                return;
            }
            // The chosen item is matched to an engine in surveyIo by feature source name.
            var selectedSvDs = cboDataStore.SelectedItem as SurveyDataStoreComboboxItem;
            foreach (SurveyEngine surveyEngine in surveyIo)
            {
                string name = surveyEngine.FeatureSourceId.Name;
                if (selectedSvDs != null && selectedSvDs.Name.Equals(name))
                {
                    // The active engine is replaced only when one exists and has a different name;
                    // the new engine's clipboard is cleared and the tree rebuilt, while the combo
                    // list is kept.
                    if (ActiveSurveyEngine != null && !ActiveSurveyEngine.FeatureSourceId.Name.Equals(name))
                    {
                        ActiveSurveyEngine = surveyEngine;
                        this.ActiveSurveyEngine.ClearClipboard();
                        RefreshUIElement();
                    }
                    // With exclusive display on, it is reapplied to the active engine, whether or
                    // not it just changed.
                    if (ActiveSurveyEngine == null || !SurveyEngine.ExclusiveVisible)
                    {
                        //Just break if exclusive is off.
                        break;
                    }
                    SurveyEngine.DisplayExclusive(this.ActiveSurveyEngine);
                    break;
                }
            }
        }
        /// <summary>
        /// Adds one OpenFilePanelInfo to the dialog's info panel when the dialog initializes; the
        /// selection and validation handlers later find it by type.
        /// </summary>
        private void pOpen_InitializePanelComponent(object sender, EventArgs e)
        {
            OpenFileDetailDialog dlg = sender as OpenFileDetailDialog;
            if (dlg == null)
            {
                return;
            }
            OpenFilePanelInfo myControl = new OpenFilePanelInfo();
            dlg.InfoPanel.Controls.Add(myControl);
        }

        private void pOpen_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // The OK button starts disabled and is enabled only when file info is read for the
            // selected path.
            e.EnableOkButton = false;
            OpenFileDetailDialog dlg = sender as OpenFileDetailDialog;
            if (dlg == null)
            {
                return;
            }
            OpenFilePanelInfo myControl = null;
            // The first OpenFilePanelInfo in the info panel is used; without one the handler
            // leaves OK disabled.
            foreach (Control ctrl in dlg.InfoPanel.Controls)
            {
                myControl = ctrl as OpenFilePanelInfo;
                if (myControl != null)
                {
                    break;
                }
            }
            if (myControl == null)
            {
                return;
            }
            // The previous info is cleared, so any selection change that is not a file change
            // leaves OK disabled.
            myControl.SelectedObject = null;
            if (e.ArgumentType == SelectionChangedEventArgs.SelectionType.FileChanged)
            {

                try
                {
                    // dlg.Tag holds the format array indexed by dlg.FormatIndex; a missing array
                    // or an index of -1 or past the end gives no info.
                    ISvIoFormat[] formats = dlg.Tag as ISvIoFormat[];
                    if (formats != null && dlg.FormatIndex !=-1 && dlg.FormatIndex < formats.Length)
                    {
                        // GetInfoFile reads the selected file for the chosen format; any exception
                        // is treated as an unreadable file and clears the info.
                        myControl.SelectedObject = formats[dlg.FormatIndex].GetInfoFile(e.PathValue);
                    }
                    else
                    {
                        myControl.SelectedObject = null;
                    }
                }
                catch (Exception)
                {
                    myControl.SelectedObject = null;
                }
            }
            if (myControl.SelectedObject != null)
            {
                e.EnableOkButton = true;
            }
        }
        /// <summary>
        /// Repeats the file check when the user confirms, reading the file again; the selection is
        /// valid only if info can be read.
        /// </summary>
        private void pOpen_ValidateSelection(object sender, ValidateSelectionEventArgs e)
        {
            e.IsSelectionValid = false;
            OpenFileDetailDialog dlg = sender as OpenFileDetailDialog;
            if (dlg == null)
            {
                return;
            }
            OpenFilePanelInfo myControl = null;
            foreach (Control ctrl in dlg.InfoPanel.Controls)
            {
                myControl = ctrl as OpenFilePanelInfo;
                if (myControl != null)
                {
                    break;
                }
            }
            if (myControl == null)
            {
                return;
            }
            myControl.SelectedObject = null;

            try
            {
                // Same format lookup as in pOpen_SelectionChanged: no array or an out-of-range
                // index leaves the selection invalid.
                ISvIoFormat[] formats = dlg.Tag as ISvIoFormat[];
                if (formats != null && dlg.FormatIndex != -1 && dlg.FormatIndex < formats.Length)
                {
                    myControl.SelectedObject = formats[dlg.FormatIndex].GetInfoFile(e.PathValue);
                }
                else
                {
                    myControl.SelectedObject = null;
                }
            }
            catch (Exception)
            {
                myControl.SelectedObject = null;
            }
            if (myControl.SelectedObject != null)
            {
                e.IsSelectionValid = true;
            }
        }

        /// <summary>
        /// Cancels any running command, then queues the setup command on the active document;
        /// errors are pushed to the error stack rather than thrown out of the menu handler.
        /// </summary>
        internal void ExecuteCOGOOptionMenuButtonClick()
        {
            try
            {

                QuadatorSurveyCommands.CancelCurrentQuadatorCommand();

                // SendStringToExecute queues the string with the document activated and no echo;
                // the trailing newline submits the command.
                Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.SendStringToExecute
                    ("'_MAPCGSETUP\n", true, false, false);
            }
            catch (Exception ex)
            {
                Autodesk.Gis.Map.DataConnect.UI.DataConnectUtils.PushErrorException(ex);
            }
        }
        internal void ExecuteCOGOMenuButtonClick(SurveyEngineCOGOOperationType opType)
        {
            try
            {
                bool active = false;
     
                // The cmdactive system variable is read as a short; a value above zero means a
                // command is running, and any other type counts as inactive.
                object isActive = Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("cmdactive");
                if (isActive is short)
                {
                    short acmdActive = (short)isActive;
                    if (acmdActive > 0)
                    {
                        //Command is active
                        active = true;
                    }
                }
           
                // While a command is active the COGO input is sent as a transparent command;
                // otherwise a point is added directly, which needs an engine in direct update
                // mode.
                if (active)
                {
                    //Send transparent
                    ActiveSurveyEngine.SendTransparentCOGOCommand(opType);
                }
                else
                {
                    if (ActiveSurveyEngine == null)
                    {
                        return;
                    }
                    if (!this.IsDirectUpdateAllowed)
                    {
                        //Not allowed
                        return;
                    }
                    //Take focus off from the panel
                    UnsafeNativeMethods.acedGraphScr();

                    // acedGraphScr and SetFocus move input from the panel to the active document's
                    // window before AddPoint starts, so the point input goes to the drawing.
                    Autodesk.AutoCAD.Windows.Window quadatorWindow = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Window;
                    UnsafeNativeMethods.SetFocus(quadatorWindow.Handle);
                    ActiveSurveyEngine.AddPoint(opType);
                }
            }
            catch (Exception exceptionCOGOVal)
            {
                Autodesk.Gis.Map.DataConnect.UI.DataConnectUtils.PushErrorException(exceptionCOGOVal);
            }
        }
        /// <summary>
        /// COGO input, inverse report and options menu items each map to one of the two methods
        /// above with the matching operation type.
        /// </summary>
        private void tsmCOGOInput_Click(object sender, EventArgs e)
        {
            ExecuteCOGOMenuButtonClick(SurveyEngineCOGOOperationType.CGO);
        }
        private void tsmCOGOInverseReport_Click(object sender, EventArgs e)
        {
            ExecuteCOGOMenuButtonClick(SurveyEngineCOGOOperationType.Inverse);
        }
        private void tsmCOGOOptions_Click(object sender, System.EventArgs e)
        {
            ExecuteCOGOOptionMenuButtonClick();
        }

        /// <summary>
        /// The import/export engine is created on first access with an empty string and cached in
        /// ioEngine for later calls.
        /// </summary>
        private ImportExport.SvImportExportEngine IOEngine
        {
            get
            {
                if (ioEngine == null)
                {
                    ioEngine = new SvImportExportEngine(string.Empty);
                }
                return ioEngine;
            }
        }

        #endregion
        /// <summary>
        /// menu items click
        /// </summary>
        private void tsData_MouseDown(object sender, MouseEventArgs e)
        {
            // The menu is hidden before its item states are recalculated and it is shown again.
            this.cmsData.Hide();
            Point point;
            bool isConnected;

            // The menu opens at a point 2 pixels in from the right and 15 up from the bottom of
            // tsData's size, e.g. a 24x25 button gives (22, 10), relative to tsbOptions.
            point = new Point(tsData.Size.Width - 2, tsData.Size.Height - 15);
            isConnected = ActiveSurveyEngine != null;

            // Allow/disallow "disconnect"
            tsmDisconnectSvDs.Enabled = isConnected;
            tsmExportToLandXml.Enabled = isConnected;
            bool isReadOnly = (ActiveSurveyEngine != null && ActiveSurveyEngine.IsReadOnlySurveyDataStore());
            // Imports are allowed with no engine or with a writable data store, and blocked only
            // for a read-only one.
            tsmImportAsciiSvDs.Enabled = ((ActiveSurveyEngine == null) || (!isReadOnly));
            tsmImportLandXMLSvDs.Enabled = ((ActiveSurveyEngine == null) || (!isReadOnly));

            // Bulk copy also needs the engine's survey layer.
            tsmBulkCopy.Enabled = (isConnected && (ActiveSurveyEngine.SurveyLayer != null));

            this.cmsData.Show(tsbOptions, point);
        }

        private void tsmNewSvDs_Click(object sender, EventArgs e)
        {
            using (NewDataStoreUI newFileUI = new NewDataStoreUI())
            {
                // Nothing happens unless the dialog returns OK.
                if (DialogResult.OK == newFileUI.ShowDialog(this))
                {
                    ProgressIndicator progress = new ProgressIndicator();
                    try
                    {

                        // An existing file at the chosen path is deleted first, so CreateDataStore
                        // always starts a new file.
                        if (System.IO.File.Exists(newFileUI.FileName))
                        {
                            System.IO.File.Delete(newFileUI.FileName);
                        }
                        // The progress indicator shows a single step while the data store is
                        // created and opened.
                        progress.Start(LocalizedStrings.GetString("CreateDataStoreTitle"), LocalizedStrings.GetString("CreateDataStoreMessage"), 1);

                        SurveyEngine.CreateDataStore(newFileUI.FileName, newFileUI.CoordinateSystemName, newFileUI.CoordinateSystemWkt, newFileUI.CoordinateSystemDescription);

                        // The NewSurveyEngineAdded handler is detached while the engine is
                        // constructed, so this panel does not also process the engine it registers
                        // itself below; the finally block reattaches it even if construction
                        // throws.
                        SurveyEngine.NewSurveyEngineAdded -= this.SurveyEngine_NewSurveyEngineAdded;

                        SurveyEngine surveyEngine;
                        try
                        {
                            surveyEngine = new SurveyEngine(newFileUI.FileName);
                        }
                        finally
                        {
                        
                            SurveyEngine.NewSurveyEngineAdded += this.SurveyEngine_NewSurveyEngineAdded;
                        }

                        if (surveyEngine != null)
                        {
                            // The new engine becomes active, gets its events hooked and joins
                            // surveyIo before the combo is refilled, so the combo lists and
                            // selects it.
                            ActiveSurveyEngine = surveyEngine;
                            HookUpTheEngineEvents();                                                        
                            surveyIo.Add(surveyEngine);
                            RefreshUIElement();
                            RefreshDataStoresCombo();
                        }
                        if (progress != null)
                        {
                            progress.End();
                        }
                        progress = null;
                    }
                    catch (System.Exception ex)
                    {
                        // On any failure the progress indicator is ended, then the exception and a
                        // localized failure message are pushed as errors.
                        if (progress != null)
                        {
                            progress.End();
                        }
                        progress = null;
                        Autodesk.Gis.Map.DataConnect.UI.DataConnectUtils.PushErrorException(ex);
                        Autodesk.Gis.Map.DataConnect.UI.DataConnectUtils.PushError(LocalizedStrings.GetString("ExcTxtFailedCreateNewDataSt"));
                    }
                }
            }
        }
    }
}
