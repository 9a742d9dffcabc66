// The survey panel's own controls that its files use, written
// from their callers: the tree node with a three-state check box, the help panel of the export
// dialog, the tree's image indexes and the file dialogs' event arguments.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Autodesk.Gis.Map.Survey.UI.Controls
{
    /// <summary>How the custom tree draws a node's connecting lines.</summary>
    public enum NodeLineType
    {
        None,
        WithoutChildren,
        WithChildren
    }

    /// <summary>
    /// A tree node with a check box of three states. A container's state follows its children:
    /// checking it checks them all, and a mix of checked and unchecked children shows Indeterminate.
    /// </summary>
    public class CheckTreeNode : TreeNode
    {
        private CheckState checkState = CheckState.Unchecked;

        public CheckTreeNode(string text, int imageIndex, int selectedImageIndex)
            : base(text, imageIndex, selectedImageIndex)
        {
        }

        public bool CheckboxVisible { get; set; }

        public bool IsContainer { get; set; }

        /// <summary>The state the tree draws (a click's AfterCheck sets it through the tree).</summary>
        public CheckState CheckState
        {
            get { return checkState; }
            set { checkState = value; }
        }

        /// <summary>The lines the tree draws: with children when the node has any.</summary>
        public NodeLineType NodeLineType
        {
            get { return Nodes.Count > 0 ? NodeLineType.WithChildren : NodeLineType.WithoutChildren; }
        }

        /// <summary>Sets the state on this node and its children, then updates its parents and tells the tree.</summary>
        public void SetCheckedState(CheckState state)
        {
            SetDown(this, state);
            for (CheckTreeNode parent = Parent as CheckTreeNode; parent != null && parent.IsContainer; parent = parent.Parent as CheckTreeNode)
            {
                bool anyChecked = false, anyUnchecked = false;
                foreach (TreeNode child in parent.Nodes)
                {
                    CheckState s = child is CheckTreeNode c ? c.CheckState : (child.Checked ? CheckState.Checked : CheckState.Unchecked);
                    anyChecked |= s != CheckState.Unchecked;
                    anyUnchecked |= s != CheckState.Checked;
                }
                parent.CheckState = anyChecked && anyUnchecked ? CheckState.Indeterminate : (anyChecked ? CheckState.Checked : CheckState.Unchecked);
            }
            (TreeView as CustomTreeView)?.OnItemStateChanged(TreeView, new CustomTreeViewEventArgs(this));
        }

        private static void SetDown(CheckTreeNode node, CheckState state)
        {
            node.CheckState = state;
            if (!node.IsContainer)
                return;
            foreach (TreeNode child in node.Nodes)
            {
                if (child is CheckTreeNode c)
                    SetDown(c, state);
                else
                    child.Checked = state == CheckState.Checked;
            }
        }
    }

    /// <summary>The node whose check state changed.</summary>
    public class CustomTreeViewEventArgs : TreeViewEventArgs
    {
        public CustomTreeViewEventArgs(TreeNode node) : base(node) { }
    }

    /// <summary>A panel that shows a bold title over a comment.</summary>
    public class HelpPanel : Panel
    {
        private readonly Label title = new Label { Dock = DockStyle.Top, AutoSize = true };
        private readonly Label comment = new Label { Dock = DockStyle.Fill };

        public HelpPanel()
        {
            title.Font = new Font(Font, FontStyle.Bold);
            Controls.Add(comment);
            Controls.Add(title);
        }

        public void SetComment(string caption, string text)
        {
            title.Text = caption;
            comment.Text = text;
        }
    }
}

namespace Autodesk.Gis.Map.Survey.UI.Utils
{
    /// <summary>The indexes of the tree's images (see SurveyManagerPanel's image list).</summary>
    public enum SurveyImageList
    {
        Surveydbs = 3,
        SurveyProject = 4,
        Survey = 5,
        SurveyPoint = 6,
        NoPoints = 7,
        ReducedPoint = 8
    }

    /// <summary>Where a coordinate system in the picker comes from.</summary>
    public enum CoordinateSystemType
    {
        DWG,
        DataStore,
        LastUsed
    }
}
