using System;
using System.Drawing;
using System.Windows.Forms;

namespace Autodesk.Gis.Map.UI
{
    /// <summary>
    /// A combo box whose drop-down part is a tree: the text box shows the picked node (its text, or
    /// its full path with BranchSeparator when FullPathText is set), the button opens the tree, and
    /// picking a node in the open tree selects it, closes the tree and raises SelectionChanged.
    /// </summary>
    public partial class ComboBoxTree : UserControl
    {
        private readonly TextBox m_text = new TextBox();
        private readonly Button m_button = new Button();
        private readonly TreeView m_tree = new TreeView();
        private readonly ToolStripDropDown m_dropDown = new ToolStripDropDown();
        private TreeNode m_selectedNode;
        private int m_treeWidth;
        private int m_treeHeight;
        private bool m_picking;

        public event EventHandler SelectionChanged;

        /// <param name="treeWidth">width of the drop-down tree; 0 takes the control's width</param>
        /// <param name="treeHeight">height of the drop-down tree</param>
        public ComboBoxTree(int treeWidth, int treeHeight)
        {
            m_treeWidth = treeWidth;
            m_treeHeight = treeHeight;
            Height = m_text.PreferredHeight;

            m_button.Text = "\u25BC";
            m_button.Dock = DockStyle.Right;
            m_button.Width = 18;
            // Mono draws no "\u25BC" in a button under 22 px high: the button is painted as a combo box's.
            m_button.Paint += (sender, e) => ControlPaint.DrawComboButton(e.Graphics, m_button.ClientRectangle, ButtonState.Normal);
            m_button.Click += delegate { DroppedDown = !DroppedDown; };
            m_text.Dock = DockStyle.Fill;
            m_text.ReadOnly = true;
            Controls.Add(m_text);
            Controls.Add(m_button);

            m_tree.BorderStyle = BorderStyle.None;
            m_tree.HideSelection = false;
            m_tree.AfterSelect += Tree_AfterSelect;
            ToolStripControlHost host = new ToolStripControlHost(m_tree);
            host.Margin = Padding.Empty;
            host.Padding = Padding.Empty;
            m_dropDown.Padding = Padding.Empty;
            // The tree measures its nodes in its own font; the drop-down hands its font to what it hosts.
            m_dropDown.Font = m_tree.Font;
            m_dropDown.Items.Add(host);
            m_dropDown.Closed += delegate { Expanded = false; };
        }

        public ComboBoxTree() : this(0, 256)
        {
        }

        /// <summary>Separates the node texts of the full path shown when FullPathText is set.</summary>
        public string BranchSeparator
        {
            get { return m_tree.PathSeparator; }
            set { m_tree.PathSeparator = value ?? "\\"; }
        }

        public ImageList Imagelist
        {
            get { return m_tree.ImageList; }
            set { m_tree.ImageList = value; }
        }

        public TreeNodeCollection Nodes
        {
            get { return m_tree.Nodes; }
        }

        /// <summary>Only nodes without children can be picked; a node with children opens instead.</summary>
        public bool AbsoluteChildrenSelectableOnly { get; set; }

        /// <summary>The tree opens expanded to the selected node.</summary>
        public bool AutoExpand { get; set; }

        /// <summary>The text shows the picked node's full path instead of its own text.</summary>
        public bool FullPathText { get; set; }

        /// <summary>Picking the node already selected raises SelectionChanged again.</summary>
        public bool AllowSameSelection { get; set; }

        /// <summary>Whether the tree is open.</summary>
        public bool Expanded { get; set; }

        public bool DroppedDown
        {
            get { return m_dropDown.Visible; }
            set
            {
                if (value == m_dropDown.Visible)
                    return;
                if (!value)
                {
                    m_dropDown.Close();
                    return;
                }
                m_tree.Size = new Size(m_treeWidth > 0 ? m_treeWidth : Width, m_treeHeight);
                if (AutoExpand && m_selectedNode != null)
                    m_selectedNode.EnsureVisible();
                m_picking = false;
                m_tree.SelectedNode = m_selectedNode;
                Expanded = true;
                m_dropDown.Show(this, new Point(0, Height));
                m_picking = true;
            }
        }

        /// <summary>The picked node; setting it shows its text without raising SelectionChanged.</summary>
        public TreeNode SelectedNode
        {
            get { return m_selectedNode; }
            set
            {
                m_selectedNode = value;
                if (value != null)
                    m_text.Text = FullPathText ? value.FullPath : value.Text;
            }
        }

        public override string Text
        {
            get { return m_text.Text; }
            set { m_text.Text = value; }
        }

        /// <summary>Sets the size of the drop-down tree (width 0: the control's width).</summary>
        public void SetTreeSize(int treeWidth, int treeHeight)
        {
            m_treeWidth = treeWidth;
            m_treeHeight = treeHeight;
        }

        private void Tree_AfterSelect(object sender, TreeViewEventArgs e)
        {
            if (!m_picking || e.Node == null)
                return;
            if (AbsoluteChildrenSelectableOnly && e.Node.Nodes.Count > 0)
            {
                e.Node.Expand();
                return;
            }
            bool same = e.Node == m_selectedNode;
            SelectedNode = e.Node;
            m_picking = false;
            m_dropDown.Close();
            if ((!same || AllowSameSelection) && SelectionChanged != null)
                SelectionChanged(this, EventArgs.Empty);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                m_dropDown.Dispose();
                m_tree.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
