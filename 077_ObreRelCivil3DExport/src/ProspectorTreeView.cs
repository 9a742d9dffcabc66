/*
 * Adds a three-state check image to a tree view. A click on the image area or the space key flips
 * a node, pushes the new state down to its tagged descendants, and recomputes each ancestor as
 * checked, unchecked or mixed. Nodes with no Tag are treated as not checkable.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace ObreRel.Civil3D.Export
{
    public class ProspectorTreeView : TreeView
    {
        /// <summary>
        /// Set only while the downward copy runs, so a nested ToggleNode reached during that copy
        /// does not start another one.
        /// </summary>
        bool busy;

        protected override void OnMouseDown(MouseEventArgs e)
        {
            TreeNode n = FindNode(e.X, e.Y);
            if (n != null)
            {
                // Returning here also skips the base handler, so a click on an untagged node's
                // check area does nothing.
                if (n.Tag == null)
                {
                    return;
                }

                // Checked turns to unchecked, and both unchecked and mixed turn to checked.
                ToggleNode(n, n.StateImageIndex == (int)ProspectorNodeState.Checked ? false : true);
            }

            base.OnMouseDown(e);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            TreeNode n = SelectedNode;
            if (n != null && e.KeyCode == Keys.Space)
            {
                if (n.Tag == null)
                {
                    return;
                }

                ToggleNode(n, n.StateImageIndex == (int)ProspectorNodeState.Checked ? false : true);
            }
            base.OnKeyDown(e);
        }


        /// <summary>
        /// Returns the node only when the point lies in the square left of its text. With
        /// ItemHeight 16 and the text at x = 60, that square spans x 28 to 44, so any click
        /// elsewhere gets null.
        /// </summary>
        TreeNode FindNode(int x, int y)
        {
            TreeNode n = GetNodeAt(x, y);
            if (n != null)
            {
                Rectangle rectCheckBox =
                    new Rectangle(n.Bounds.Left - this.ItemHeight * 2, n.Bounds.Top, this.ItemHeight, this.ItemHeight);

                if (rectCheckBox.Contains(x, y))
                {
                    return n;
                }
            }

            return null;
        }

        private void ToggleNode(TreeNode node, bool value)
        {
            if (node.Tag == null)
            {
                return;
            }

            node.StateImageIndex = value ? (int)ProspectorNodeState.Checked : (int)ProspectorNodeState.UnChecked;

            if (!busy)
            {
                busy = true;
                CopyCheckedToChildren(node.Nodes, value);
                busy = false;
            }

            if (node.Parent != null)
            {
                FixupParentState(node.Parent);
            }
        }

        private static void CopyCheckedToChildren(TreeNodeCollection nodes, bool value)
        {
            foreach (TreeNode n in nodes)
            {
                if (n.Tag == null)
                {
                    continue;
                }

                n.Checked = value;
                n.StateImageIndex = n.Checked ? (int)ProspectorNodeState.Checked : (int)ProspectorNodeState.UnChecked;

                if (n.Nodes.Count > 0)
                {
                    CopyCheckedToChildren(n.Nodes, value);
                }
            }
        }

        private static void FixupParentState(TreeNode node)
        {
            // The first child's state seeds the comparison, and this is only reached from a child,
            // so the node has at least one child.
            ProspectorNodeState state = (ProspectorNodeState)node.Nodes[0].StateImageIndex;
            node.StateImageIndex = (int)GetChildState(node.Nodes, state);

            if (node.Parent != null)
            {
                FixupParentState(node.Parent);
            }
        }

        /// <summary>
        /// Scans all descendants, not just the direct children. Once one differs from the seed, the
        /// result is TriState and stays so, and a mixed child counts as unchecked.
        /// </summary>
        private static ProspectorNodeState GetChildState(TreeNodeCollection nodes, ProspectorNodeState state)
        {
            foreach (TreeNode n in nodes)
            {
                if (n.StateImageIndex == (int)ProspectorNodeState.Checked)
                {
                    if (state != ProspectorNodeState.Checked)   // not same any more
                    {
                        state = ProspectorNodeState.TriState;
                    }
                }
                else if (state != ProspectorNodeState.UnChecked)    // not same any more
                {
                    state = ProspectorNodeState.TriState;
                }

                if (n.Nodes.Count > 0)
                {
                    state = GetChildState(n.Nodes, state);
                }
            }

            return state;
        }

    }
}
