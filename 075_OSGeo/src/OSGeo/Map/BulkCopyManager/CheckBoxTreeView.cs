// The bulk copy program's trees, written from their callers: the source tree with three-state check
// boxes (checking a node checks or clears its whole branch; a parent shows checked, partly checked or
// unchecked from its children; each change is announced before and after), and the target tree beside
// it. Each names the other as its bound tree.
using System.Windows.Forms;

namespace OSGeo.Map.BulkCopyManager
{
    /// <summary>The kinds of node of the source tree.</summary>
    public enum NodeType
    {
        Schema,
        Table,
        Class,
        Property,
        Geometry,
        Layer,
        LayerHolder,
        LayerProperty,
        LayerGeometryProperty,
        Survey,
        SurveyPointClass,
        Join,
        Calculated
    }

    public delegate void CheckBoxTreeNodeStateChangeHandler(object sender, CheckBoxTreeNodeStateChangeEventArgs e);

    public class CheckBoxTreeView : TreeView
    {
        private bool settingChecks;

        /// <summary>The tree kept beside this one (the target tree).</summary>
        public TreeView BindTreeView { get; set; }

        /// <summary>Raised before a node's state changes, with the new state.</summary>
        public event CheckBoxTreeNodeStateChangeHandler BeforeNodeCheckStateChange;

        /// <summary>Raised after a node's state changed, with the old state.</summary>
        public event CheckBoxTreeNodeStateChangeHandler AfterNodeCheckStateChange;

        public void NotifyBeforeNodeCheckStateChange(CheckBoxTreeNode node, CheckBoxTreeNode.CheckState newState)
        {
            if (BeforeNodeCheckStateChange != null)
                BeforeNodeCheckStateChange(this, new CheckBoxTreeNodeStateChangeEventArgs(node, newState));
        }

        public void NotifyAfterNodeCheckStateChange(CheckBoxTreeNode node, CheckBoxTreeNode.CheckState oldState)
        {
            if (AfterNodeCheckStateChange != null)
                AfterNodeCheckStateChange(this, new CheckBoxTreeNodeStateChangeEventArgs(node, oldState));
        }

        /// <summary>Sets the node and its whole branch to the state, then each parent from its children.</summary>
        public void SetState(CheckBoxTreeNode node, CheckBoxTreeNode.CheckState state)
        {
            if (node == null)
                return;
            SetBranch(node, state);
            for (CheckBoxTreeNode parent = node.Parent as CheckBoxTreeNode; parent != null; parent = parent.Parent as CheckBoxTreeNode)
                SetOne(parent, StateOfChildren(parent));
        }

        private void SetBranch(CheckBoxTreeNode node, CheckBoxTreeNode.CheckState state)
        {
            SetOne(node, state);
            foreach (TreeNode child in node.Nodes)
            {
                CheckBoxTreeNode box = child as CheckBoxTreeNode;
                if (box != null)
                    SetBranch(box, state);
            }
        }

        private void SetOne(CheckBoxTreeNode node, CheckBoxTreeNode.CheckState state)
        {
            if (node.State != state)
                node.State = state;
            settingChecks = true;
            try
            {
                node.Checked = state != CheckBoxTreeNode.CheckState.Unchecked;
            }
            finally
            {
                settingChecks = false;
            }
        }

        private static CheckBoxTreeNode.CheckState StateOfChildren(CheckBoxTreeNode parent)
        {
            bool any = false, all = true;
            foreach (TreeNode child in parent.Nodes)
            {
                CheckBoxTreeNode box = child as CheckBoxTreeNode;
                if (box == null)
                    continue;
                any |= box.State != CheckBoxTreeNode.CheckState.Unchecked;
                all &= box.State == CheckBoxTreeNode.CheckState.Checked;
            }
            return all && any ? CheckBoxTreeNode.CheckState.Checked
                : any ? CheckBoxTreeNode.CheckState.PatialChecked : CheckBoxTreeNode.CheckState.Unchecked;
        }

        /// <summary>A check box the user clicks sets the node's branch checked or unchecked.</summary>
        protected override void OnAfterCheck(TreeViewEventArgs e)
        {
            base.OnAfterCheck(e);
            CheckBoxTreeNode node = e.Node as CheckBoxTreeNode;
            if (settingChecks || node == null)
                return;
            SetState(node, node.State == CheckBoxTreeNode.CheckState.Checked ? CheckBoxTreeNode.CheckState.Unchecked : CheckBoxTreeNode.CheckState.Checked);
        }

        /// <summary>The form draws no text of this tree (owner drawn, it shows no names): each node's text is drawn as usual.</summary>
        protected override void OnDrawNode(DrawTreeNodeEventArgs e)
        {
            e.DrawDefault = true;
            base.OnDrawNode(e);
        }
    }

    public class SyncTreeView : TreeView
    {
        /// <summary>The tree kept beside this one (the source tree).</summary>
        public TreeView BindTreeView { get; set; }
    }
}
