/*
 * Shows one workspace as a tree inside a user control, with a single button that switches between
 * entering and finishing a populate-workspace mode. PopulateWorkspace rebuilds the tree for plain
 * viewing. EnterPopulateWorkspaceMode rebuilds it, colors the top-level nodes blue, overrides the
 * tree's context menu and turns the button into Done; ExitPopulateWorkspaceMode undoes these
 * steps. The button's Tag holds a bool that tells the click handler which MainForm call to make. A
 * floating hint label is shown while no second-level node is expanded and hidden otherwise, and
 * this is rechecked after every expand or collapse.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using System.Data;
using System.Text;

namespace Autodesk.AutoCAD.Customization {
    public class WorkspaceTreeView : UserControl {
        private TreeViewControl treeViewControl;
        private Label floatingLabel;
        private Button popOrDonebutton;
        private CUIWorkspaceNode mCurrWorkspaceNode = null; // The workspace node that the tree represents   
        private System.ComponentModel.Container components = null;
        /// <summary>
        /// True between EnterPopulateWorkspaceMode and ExitPopulateWorkspaceMode; showFloatingText
        /// reads it to choose which hint text to show.
        /// </summary>
        private bool mPopWorkspaceMode = false;

        public WorkspaceTreeView() {
            InitializeComponent();
            // The label takes the tree's background color so it blends into the tree, and it gets
            // a light foreground color.
            floatingLabel.BackColor = this.treeViewControl.TreeView.BackColor;
            floatingLabel.ForeColor = SystemColors.ControlLightLight;
            // Expand and collapse events both run updateFloatingLabel, which decides whether the
            // hint stays visible.
            this.treeViewControl.TreeView.AfterExpand += new TreeViewEventHandler(TreeView_AfterExpand);
            this.treeViewControl.TreeView.AfterCollapse += new TreeViewEventHandler(TreeView_AfterCollapse);
        }
        public TreeViewControl TreeViewControl {
            get { return treeViewControl; }
        }
        public CUIWorkspaceNode WorkspaceNode {
            get { return mCurrWorkspaceNode; }
        }
        /// <summary>
        /// Rebuilds the tree from the given node and records that node as the current workspace.
        /// The button is reset to its populate state, or disabled when the node's CUI file is
        /// read-only. wsNodeFrom must not be null, because its CUIFile is read before anything
        /// else.
        /// </summary>
        public void PopulateWorkspace(CUIWorkspaceNode wsNodeFrom) {
            this.treeViewControl.ClearTree();
            showFloatingText();
            toggleButton(false, wsNodeFrom.CUIFile);
            populateWorkspace(wsNodeFrom);
            mCurrWorkspaceNode = wsNodeFrom;
        }
        internal bool InPopulateWorkspaceMode {
            get { return mPopWorkspaceMode; }
        }
        /// <summary>
        /// Unlike PopulateWorkspace, this does not change WorkspaceNode. The flag is set first so
        /// that showFloatingText picks the add-content hint. Only top-level nodes are recolored
        /// blue.
        /// </summary>
        public void EnterPopulateWorkspaceMode(CUIWorkspaceNode wsNode) {
            this.mPopWorkspaceMode = true;
            toggleButton(false, wsNode.CUIFile);
            showFloatingText();
            populateWorkspace(wsNode);
            foreach (TreeNode tn in this.treeViewControl.TreeView.Nodes) {
                TreeViewControl.SetTextColor(tn, Color.Blue);
            }
            this.treeViewControl.TreeView.OverrideContextMenu = true;
            // The first toggleButton call restores the enabled state; this second call turns the
            // button into Done. A read-only file leaves the button disabled.
            toggleButton(true, wsNode.CUIFile);
        }
        private void showFloatingText() {
            this.floatingLabel.Show();
            if (this.mPopWorkspaceMode) {
                this.floatingLabel.Text = LocalResources.GetString("DLG_AddContentPopulateWorkspace");
                return;
            }
            this.floatingLabel.Text = LocalResources.GetString("DLG_ClickPopulateWorkspace");
        }
        /// <summary>
        /// Passing null skips the read-only check, so the button is always re-enabled with its
        /// populate text. The label is then judged from the current expansion state instead of
        /// being forced visible.
        /// </summary>
        public void ExitPopulateWorkspaceMode() {
            this.mPopWorkspaceMode = false;
            toggleButton(false, null);
            this.treeViewControl.TreeView.OverrideContextMenu = false;
            foreach (TreeNode tn in this.treeViewControl.TreeView.Nodes) {
                TreeViewControl.SetTextColor(tn, SystemColors.ControlText);
            }
            updateFloatingLabel();
        }
        /// <summary>
        /// A read-only file disables the button and returns before its text or Tag changes, so Tag
        /// keeps its earlier value. Tag true means the next click enters populate mode; false means
        /// the next click finishes it.
        /// </summary>
        private void toggleButton(bool showDone, CustomizationSection cui) {
            if ((object)cui != null && cui.ReadOnly == true) {
                this.popOrDonebutton.Enabled = false;
                return;
            }

            if (this.popOrDonebutton.Enabled == false) {
                this.popOrDonebutton.Enabled = true;
            }
            if (showDone) {
                this.popOrDonebutton.Text = LocalResources.GetString("DLG_Button_Done");
                this.popOrDonebutton.Tag = false;
            } else {
                this.popOrDonebutton.Text = LocalResources.GetString("DLG_Button_PopulateWorkspace");
                this.popOrDonebutton.Tag = true;
            }
        }
        /// <summary>
        /// Clears the tree and adds a new root node that wraps the same Workspace and CUI file, so
        /// old nodes are never reused. BeginUpdate and EndUpdate wrap the rebuild so the tree does
        /// not redraw once per node.
        /// </summary>
        private void populateWorkspace(CUIWorkspaceNode wsNodeFrom) {
            Workspace ws = wsNodeFrom.Tag as Workspace;
            this.treeViewControl.ClearTree();
            MultiSelectTreeview tv = this.treeViewControl.TreeView;
            tv.BeginUpdate();
            CUIWorkspaceNode rootWs = new CUIWorkspaceNode(ws, wsNodeFrom.CUIFile);
            tv.Nodes.Add(rootWs);
            rootWs.updateActiveLabel();
            populateWorkspace(rootWs, ws, wsNodeFrom.CUIFile);
            rootWs.Expand();
            tv.EndUpdate();
        }

        /// <summary>
        /// Rebuilds the tree and keeps which second-level nodes were expanded, matched by position.
        /// For example, if the old tree had 3 children and the new one has 4, the fourth child
        /// keeps its default state. The tree must already have a root node, because Nodes[0] is
        /// read first. Each tag in checkedTagNodes is looked up in the new tree, and tags that are
        /// no longer found are dropped from the selection.
        /// </summary>
        public void RePopulateWorkspace(CUIWorkspaceNode wsNode, ArrayList checkedTagNodes) {
            MultiSelectTreeview tv = this.treeViewControl.TreeView;
            bool[] expanded = new bool[tv.Nodes[0].Nodes.Count];
            int i = 0;
            foreach (TreeNode tn in tv.Nodes[0].Nodes) {
                expanded[i++] = tn.IsExpanded;
            }
            this.populateWorkspace(wsNode);
            i = 0;
            foreach (TreeNode tn in tv.Nodes[0].Nodes) {
                if (i < expanded.Length) {
                    if (expanded[i++]) {
                        tn.Expand();
                    }
                }
                // Every child is recolored blue whether or not it is expanded, which matches the
                // populate-mode coloring.
                TreeViewControl.SetTextColor(tn, Color.Blue);
            }
            if (checkedTagNodes.Count > 0) {
                ArrayList tn = new ArrayList();
                foreach (object tag in checkedTagNodes) {
                    TreeNode tn0 = tv.FindTreeNodeTag(tag);
                    if (tn0 != null) {
                        tn.Add(tn0);
                    }
                }
                tv.SelectNodes(tn);
            }
        }
        /// <summary>
        /// The node builds its own children.
        /// </summary>
        private void populateWorkspace(CUIWorkspaceNode wsNode, Workspace ws, CustomizationSection cui) {
            wsNode.PopulateChildNodes();
        }
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WorkspaceTreeView));
            this.treeViewControl = new TreeViewControl();
            popOrDonebutton = new Button();
            floatingLabel = new Label();
            this.SuspendLayout();
            // treeViewControl
            resources.ApplyResources(this.treeViewControl, "treeViewControl");
            this.treeViewControl.Name = "treeViewControl";
            // popOrDonebutton
            resources.ApplyResources(popOrDonebutton, "popOrDonebutton");
            popOrDonebutton.Name = "popOrDonebutton";
            popOrDonebutton.Click += new EventHandler(popWspace_Click);
            // floatingLabel
            resources.ApplyResources(floatingLabel, "floatingLabel");
            floatingLabel.BackColor = SystemColors.Control;
            floatingLabel.Name = "floatingLabel";
            floatingLabel.UseWaitCursor = true;
            Controls.Add(floatingLabel);
            // this
            this.Controls.Add(this.treeViewControl);
            this.Controls.Add(popOrDonebutton);
            this.Name = "WorkspaceTreeView";
            resources.ApplyResources(this, "$this");
            this.ResumeLayout(false);
        }
        /// <summary>
        /// Acts on the bool that toggleButton stored in Tag: true starts populate mode through
        /// MainForm, and false ends it.
        /// </summary>
        private void popWspace_Click(object sender, EventArgs e) {
            MainForm mf = MainForm.mainTab;
            if ((bool)popOrDonebutton.Tag) {
                mf.PopulateWorkspaceMode();
            } else {
                mf.PopuplateWorkspaceModeDone();
            }
        }
        private void TreeView_AfterCollapse(object sender, TreeViewEventArgs e) {
            this.updateFloatingLabel();
        }
        private void TreeView_AfterExpand(object sender, TreeViewEventArgs e) {
            this.updateFloatingLabel();
        }
        /// <summary>
        /// The hint stays visible unless the root is expanded and at least one of its direct
        /// children is also expanded. For example, with the root expanded and all its children
        /// collapsed, the hint is shown. An empty tree leaves the label unchanged.
        /// </summary>
        private void updateFloatingLabel() {
            MultiSelectTreeview tv = this.treeViewControl.TreeView;
            if (tv.Nodes.Count == 0) return;
            TreeNode tn = tv.Nodes[0];
            bool show = true;
            if (tn.IsExpanded) {
                foreach (TreeNode tn0 in tn.Nodes) {
                    if (tn0.IsExpanded) {
                        show = false;
                        break;
                    }
                }
            }
            if (show) {
                showFloatingText();
            } else {
                floatingLabel.Hide();
            }
        }
    }
}
