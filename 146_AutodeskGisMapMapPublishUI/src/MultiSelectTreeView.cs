using System;
using System.Windows.Forms;
using System.Drawing;
using System.Collections;
using System.ComponentModel;

namespace Autodesk.Gis.Map.MapPublish.UI
{
    /// <summary>
    /// Tree view that keeps its own multi-node selection in selNodes and cancels the base control's
    /// selection, so only nodes under one parent are selected at a time. The base SelectedNode is
    /// set only through ChangeSelectedNode, which lets base selection events through.
    /// </summary>
    public class MultiSelectTreeView : TreeView
    {
        #region variable declaration
        /// <summary>
        /// True if selections succeed on right mousebutton over a node.
        /// </summary>
        public bool RightSelect = false;

        /// <summary>
        /// True if control is currently forcing a selection because underlying stuff
        /// went wrong.
        /// </summary>
        private bool doUnderlyingSelection = false;

        /// <summary>
        /// Last selected start of shift selection.
        /// </summary>
        private TreeNode selectStartNode = null;

        /// <summary>
        /// Current target of Dragdrop.
        /// </summary>
        private TreeNode hoverNode = null;

        /// <summary>
        /// Selected nodes, keyed by the node's hash code.
        /// </summary>
        private Hashtable selNodes;

        /// <summary>
        /// Currently selected node.
        /// </summary>
        private TreeNode selNode;
        #endregion

        #region Properties.

        /// <summary>
        /// Returns the actual selected nodes.
        /// </summary>
        /// <remarks>
        /// Hidden to avoid Confusion with SelectedNodes (plural) property when coding.
        /// </remarks>
        public new TreeNode SelectedNode
        {
            // Returns the focus node kept by this control, not the base control's selection, which
            // is kept null or mirrored by ChangeSelectedNode.
            get { return SelNode; }
            // Setting a new non-null node clears the whole selection and selects only that node;
            // setting null deselects the current focus node.
            set { SelNode = value; }
        }

        /// <summary>
        /// Array (cannot be empty) of selected nodes or a null value. 
        /// </summary>
        [DefaultValue(null)]
        [Browsable(false)]
        public ArrayList SelectedNodes
        {
            get
            {
                ArrayList nodes = new ArrayList();
                // Order follows the hash table, not tree order or selection order, so callers must
                // not rely on the order of the returned list.
                foreach (TreeNodeW tnw in selNodes.Values)
                {
                    nodes.Add(tnw.Node);
                }

                return (nodes);
            }
            set
            {
                // Every node except the last is added without moving focus; the last one then
                // becomes the focus node. The new nodes are added to the current selection, which
                // SelectNode clears first if they have a different parent.
                for (int i = 0; i < value.Count - 1; i++)
                {
                    SelectNode((TreeNode)value[i], false);
                }

                // An empty list changes nothing; a null list throws on value.Count.
                if (value.Count > 0)
                {
                    SelectNode((TreeNode)value[value.Count - 1], true);
                }
            }
        }

        /// <summary>
        /// Get or set selected node. Set will clear the previous selection.
        /// </summary>
        private TreeNode SelNode
        {
            get { return (selNode); }
            set
            {
                // Assigning the node that already has focus does nothing, so a selection of
                // several nodes is not collapsed to one.
                if (value != selNode)
                {
                    if (value != null)
                    {
                        SelectNode(value);
                    }
                    else
                    {
                        // Only removes selNode from the set; selNode itself still points at the
                        // node.
                        DeselectNode(selNode, true);
                    }
                }
            }
        }

        /// <summary>
        /// Gets number of selected nodes.
        /// </summary>
        [Browsable(false)]
        [DefaultValue(0)]
        public int SelectedNodeCount
        {
            get
            {
                int ret;
                // In single-select mode the count comes from the base control because selNodes is
                // not kept up to date there.
                if (MultiSelect)
                {
                    ret = selNodes.Count;
                }
                else
                {
                    ret = (base.SelectedNode == null) ? 0 : 1;
                }

                return ret;
            }
        }
        #endregion

        #region Variables
        /// <summary>
        /// Use multiselect (true) or single-select (false)
        /// </summary>
        public bool MultiSelect = true;
        #endregion

        #region constructor
        public MultiSelectTreeView()
        {
            // Double buffering together with painting in WM_PAINT reduces flicker when many nodes
            // change color at once.
            this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            this.SetStyle(ControlStyles.DoubleBuffer, true);
            this.SetStyle(ControlStyles.ResizeRedraw, true);
            this.SetStyle(ControlStyles.Selectable, true);
            this.SetStyle(ControlStyles.SupportsTransparentBackColor, true);

            // init
            selNodes = new Hashtable();
            // The selection starts empty; selNodes must exist before any selection call because
            // every path reads it.
            selNode = null;
            selectStartNode = null;
        }
        #endregion

        #region Selection and Customization Functions
        /// <summary>
        /// Clears previous selections and sets the indicated node as selected.
        /// </summary>
        /// <param name="n">Node to select. If this value is null, nothing is changed.</param>
        private void SelectNode(TreeNode n)
        {
            if (n != null)
            {
                // Clears everything first so that this overload always leaves exactly one selected
                // node.
                DeselectAllNodes();

                // New selection
                selNodes.Add(n.GetHashCode(), new TreeNodeW(n));
                // Also sets the base selection while the suppression flag is raised, so the rule
                // that the base selection is cancelled is not broken.
                ChangeSelectedNode(n);
            }
        }

        /// <summary>
        /// Appends the indicated node to current selection. Operates on current selection method when
        /// MultiSelect is false.
        /// </summary>
        /// <param name="n">Node to select.</param>
        /// <param name="changeSelNode">True to change selected node, false otherwise.</param>
        private void SelectNode(TreeNode n, bool changeSelNode)
        {
            if (n != null)
            {
                if (MultiSelect)
                {
                    // If selection exists currently.
                    if (selNodes.Count > 0)
                    {
                        // Only the first stored entry is checked. This is enough because the code
                        // keeps every selected node under the same parent.
                        bool deselectAll = false;

                        // create a TreeNode out of selNodes collection.
                        foreach (TreeNodeW tnw in selNodes.Values)
                        {
                            // Checks for Shared parents only. If no shared parent is found,
                            // deselect all.
                            deselectAll = SharedParent(n, tnw.Node);
                            break;
                        }

                        // Adding a node that has a different parent replaces the selection instead
                        // of mixing levels.
                        if (!deselectAll)
                        {
                            DeselectAllNodes();
                        }
                    }

                    // Keyed by hash code, so selecting an already selected node is a no-op rather
                    // than a duplicate-key exception.
                    if (!selNodes.ContainsKey(n.GetHashCode()))
                    {
                        selNodes.Add(n.GetHashCode(), new TreeNodeW(n));
                    }


                    // The color is applied even when the node was already in the set, so a repeat
                    // select refreshes colors that focus changes may have reset.
                    HighlightNode(n);
                    if (changeSelNode)
                    {
                        ChangeSelectedNode(n);
                    }

                }
                else // MultiSelect false
                {
                    // Assigns the same node to both the own and the base selection.
                    SelectedNode = base.SelectedNode = n;
                }
            }
        }

        /// <summary>
        /// Removes the node from the selection.
        /// </summary>
        /// <param name="n">Node to deselect.</param>
        private void DeselectNode(TreeNode n, bool changeSelNode)
        {
            bool remove = false;
            // Null, nodes that are not selected and an empty selection all return early without
            // touching colors.
            if ((n != null) && (SelectedNodeCount > 0) && IsNodeSelected(n))
            {
                remove = true;
            }
            else
            {
                return;
            }

            if (remove && selNodes.ContainsKey(n.GetHashCode()))
            {
                // Change the Nodes icon to an unselected one.
                TreeNodeW.DoSelect((TreeNodeW)(selNodes[n.GetHashCode()]), false);
                // changeSelNode is not used here, so selNode can still point at the removed node.
                selNodes.Remove(n.GetHashCode());
                UnhighlightNode(n);
            }
        }

        /// <summary>
        /// Selects node if it isn't already selected. Deselects it if it is.
        /// </summary>
        /// <param name="node">Node to be selected.</param>
        private void ToggleSelection(TreeNode node, bool changeSelNode)
        {
            if (IsNodeSelected(node))
            {
                DeselectNode(node, changeSelNode);
            }
            else
            {
                SelectNode(node, changeSelNode);
                // A Ctrl-click that adds a node also makes it the anchor for the next Shift range.
                // A Ctrl-click that removes a node leaves the anchor as it was.
                selectStartNode = selNode;
            }
        }

        // Clears 'selNodes' after unhighlighting and unselecting all selected nodes.
        public void DeselectAllNodes()
        {
            // Change icons on all selected nodes. Clear the selection array.
            foreach (TreeNodeW tnw in selNodes.Values)
            {
                // Images are reset before the set is cleared, because after Clear the wrappers can
                // no longer be reached.
                TreeNodeW.DoSelect(tnw, false);
                UnhighlightNode(tnw.Node);
            }
            // selNode and selectStartNode are left as they are. Callers that need a new focus node
            // set it themselves.
            selNodes.Clear();
        }

        /// <summary>
        /// Removes a node. If the node has focus, move focus to previous or next
        /// (in that order) visible node.
        /// </summary>
        /// <param name="node">Node to be removed.</param>
        /// <returns>True if node was selected, false if not.</returns>
        private bool RemoveNode(TreeNode node)
        {
            // Drops the node, or its first selected descendant branch, from the set before the
            // node leaves the tree.
            bool sibsel = SeekAndClearSelection(node);

            if (sibsel)
            {
                // If this node has siblings. Throw focus their way.
                TreeNode tn = node.PrevVisibleNode;

                if (tn == null)
                {
                    tn = node.IsExpanded ? node.NextNode : node.NextVisibleNode;
                }

                // When the removed branch held a selection, a neighboring visible node is selected
                // so the selection does not become empty. If no neighbor exists, tn is null and
                // nothing is selected.
                SelectNode(tn, true);
            }

            // Don't move this above the SelectNode line! The .NextVisbile fails!
            node.Remove();

            // True only when this node or one of its descendants was selected.
            return (sibsel);
        }

        /// <summary>
        /// Remove multiple nodes from the tree. Can also select new node if the nodes cleared have siblings. 
        /// </summary>
        /// <param name="nodes">Collection of Treenodes.</param>
        /// <returns>True if any removed node was selected.</returns>
        public bool RemoveNodes(ArrayList nodes)
        {
            bool ret = false;

            // The list is a separate collection, so removing nodes from the tree does not change
            // what this loop iterates over.
            foreach (TreeNode tn in nodes)
            {
                // Uses |= rather than || so that every node is removed, even after one has
                // reported true.
                ret |= RemoveNode(tn);
            }

            return ret;
        }

        private bool RemoveNodes(TreeNodeCollection toClear)
        {
            if (toClear == null)
            {
                return false;
            }

            bool ret = false;

            // This iterates the live collection that RemoveNode shrinks, so removing while
            // enumerating can throw or skip nodes.
            foreach (TreeNode tn in toClear)
            {
                ret |= RemoveNode(tn);
            }

            return (ret);
        }

        /// <summary>
        /// Clears the node from selection and any of its children.
        /// </summary>
        /// <param name="node">Node to clear selection for.</param>
        private bool SeekAndClearSelection(TreeNode node)
        {
            // If node is selected. Clear it in the selNodes array.
            if (IsNodeSelected(node))
            {
                // Returns at once without visiting the children. Because all selected nodes share
                // one parent, a selected node's descendants cannot also be selected.
                selNodes.Remove(node.GetHashCode());
                return true;
            }

            // Look in children for selected nodes
            bool ret = false;
            foreach (TreeNode ch in node.Nodes)
            {
                // Uses | so every child branch is visited and cleaned, not just up to the first
                // hit.
                ret = ret | SeekAndClearSelection(ch);
            }

            return ret;
        }
        #endregion

        #region Event handlers
        /// <summary>
        /// Reacts to the control gaining focus.
        /// </summary>
        /// <param name="e">Native Args.</param>
        protected override void OnGotFocus(EventArgs e)
        {
            if (MultiSelect)
            {
                // Colors are repainted for focus but the images are left unchanged; HighlightNode
                // chooses colors based on Focused.
                HighlightSelection(true, false);
            }
            base.OnGotFocus(e);
        }

        /// <summary>
        /// Reacts to the control losing focus.
        /// </summary>
        /// <param name="e">Native Args.</param>
        protected override void OnLostFocus(EventArgs e)
        {
            if (MultiSelect)
            {
                // Unhighlighting on focus loss still keeps selNodes, so the selection comes back
                // on the next focus.
                HighlightSelection(false, false);
            }
            base.OnLostFocus(e);
        }

        /// <summary>
        /// Reacts to the Enter event.
        /// </summary>
        /// <param name="e">Native args.</param>
        protected override void OnEnter(EventArgs e)
        {
            if (MultiSelect)
            {
                HighlightSelection(true, false);
            }
            base.OnEnter(e);
        }

        /// <summary>
        /// Reacts to Leave event.
        /// </summary>
        /// <param name="e">Native Args.</param>
        protected override void OnLeave(EventArgs e)
        {
            if (MultiSelect)
            {
                HighlightSelection(false, false);
            }
            base.OnLeave(e);
        }

        /// <summary>
        /// Reacts to before select event and prevents the default actions. 
        /// </summary>
        /// <param name="e">Native event args.</param>
        protected override void OnBeforeSelect(TreeViewCancelEventArgs e)
        {
            if (MultiSelect)
            {
                // Outside ChangeSelectedNode, every base selection is cancelled and replaced by
                // this control's own logic.
                if (!doUnderlyingSelection)
                {
                    // Keyboard moves are skipped here because OnKeyDown and WndProc already call
                    // DoSelection or SelectedNode. Running them again would apply the selection
                    // twice.
                    if (e.Action != TreeViewAction.ByKeyboard)
                    {
                        DoSelection(e.Node);
                    }

                    // Stop default highlighting of nodes.
                    e.Cancel = true;
                }
            }

            // For internal use.
            if (doUnderlyingSelection)
            {
                // The base event (and its handlers) runs only for selections made by
                // ChangeSelectedNode, so subscribers see one event per real change.
                base.OnBeforeSelect(e);
            }
        }


        /// <summary>
        /// Manage mouse down clicks forgoing single node selections.
        /// </summary>
        /// <param name="node">Clicked node.</param>
        private void DoSelection(TreeNode node)
        {
            // Clear the underlying selection. Work with own stuff.
            base.SelectedNode = null;

            // Get Key State
            bool ctrl = ((int)(Control.ModifierKeys & Keys.Control) == (int)Keys.Control);
            bool shift = ((int)(Control.ModifierKeys & Keys.Shift) == (int)Keys.Shift);

            // Top-level check
            if (selNode == null)
            {
                // When nothing has focus yet, the clicked node acts as the focus and the range
                // anchor.
                selNode = node;
            }

            // This result is not used below.
            bool shareParent = SharedParent(node, selNode);

            if (ctrl && !shift)
            {
                // Deselect the current selection
                if (TogglePermitted(node))
                {
                    ToggleSelection(node, true);
                }
            }
            else if (shift)
            {
                // Do selection Between nodes.
                TreeNode range = GetClosestNode(node);

                // GetClosestNode returns null only for a null click, so a Shift-click on a node
                // normally always selects something.
                if (range != null)
                {
                    // Always clear selection for shift operations. Otherwise 
                    // The startRange will never get updated.
                    if (!ctrl)
                    {
                        // Ctrl+Shift adds the range to the existing selection; Shift alone
                        // replaces it.
                        DeselectAllNodes();
                    }

                    // Select the selected node if there was none prior, or if it lies under another parent!
                    if ((selectStartNode == null) || !SharedParent(selectStartNode, selNode))
                    {
                        selectStartNode = selNode;
                    }

                    // Alter _selRange if you need to, but you must SelectNodes
                    TreeNode tmpStartRange = selectStartNode;

                    // The range is taken from the anchor's siblings, and range always lies in that
                    // same collection. For example, anchor index 4 and clicked index 1 select
                    // indexes 1 to 4.
                    TreeNodeCollection sib = GetSiblingNodes(tmpStartRange);

                    // OK. Do the selection.
                    int a = tmpStartRange.Index;
                    int b = range.Index;

                    if (b < a)
                    {
                        int t = a;
                        a = b;
                        b = t;
                    }

                    for (int i = a; i <= b; i++)
                    {
                        SelectNode(sib[i], false);
                    }

                    // Focus moves to the range end while the anchor stays, so repeated
                    // Shift-clicks grow or shrink from the same start.
                    ChangeSelectedNode(range);
                }
            }
            else
            {
                DeselectAllNodes();
                SelectNode(node, true);
                // A plain click resets the Shift anchor to the clicked node.
                selectStartNode = selNode;
            }

            // Update colors.
            HighlightSelection(true, true);
        }

        /// <summary>
        /// Reacts to key down messages.
        /// </summary>
        /// <param name="e">Native args.</param>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            if (selNode != null && MultiSelect)
            {
                switch (e.KeyCode)
                {
                    case Keys.Right:
                        // Handled in the WndProc override.
                        break;
                    case Keys.Left:
                        // Handled in the WndProc override.
                        break;
                    case Keys.Up:
                        TreeNode prev = selNode.PrevVisibleNode;

                        if ((prev != null) && (!e.Control))
                        {
                            TreeNode snp = null;
                            if (e.Shift)
                            {
                                // Shift+Up only moves within the current siblings and stops at the
                                // first one, unlike a plain Up, which walks every visible node.
                                snp = GetFollowingSiblingNode(selNode, false);
                            }
                            else
                            {
                                snp = prev;
                            }

                            if (snp != null)
                            {
                                // Goes through DoSelection so Shift arrows read the live modifier
                                // keys and extend the range from the anchor.
                                DoSelection(snp);
                            }
                        }
                        break;
                    case Keys.Down:
                        TreeNode next = selNode.NextVisibleNode;

                        if ((next != null) && (!e.Control))
                        {
                            TreeNode nxt = null;
                            if (e.Shift)
                            {
                                nxt = GetFollowingSiblingNode(selNode, true);
                            }
                            else
                            {
                                nxt = next;
                            }

                            if (nxt != null)
                            {
                                DoSelection(nxt);
                            }
                        }
                        break;
                    case Keys.A:
                        if (!e.Control)
                        {
                            break;
                        }
                        // Select All sibling nodes
                        TreeNodeCollection col = GetSiblingNodes(selNode);

                        foreach (TreeNode n in col)
                        {
                            SelectNode(n, false);
                        }
                        // Reapplies the focus node so the base selection agrees with it after the
                        // bulk select.
                        ChangeSelectedNode(selNode);
                        break;
                    default:
                        break;
                }
            }
            base.OnKeyDown(e);
        }

        ///<summary>
        /// Windows Proc Override. Needed to intercept the Right
        /// cursor key, which fails to intercept with OnKeyDown overrides.
        ///</summary>
        /// <param name="m">Native message.</param>
        protected override void WndProc(ref Message m)
        {
            // A WParam carries a virtual-key code only in keyboard messages, so these flags are
            // meaningful only once m.Msg is checked below.
            bool isLeft = (VK_LEFT == m.WParam);
            bool isRight = (VK_RIGHT == m.WParam);

            bool control = ((int)(Control.ModifierKeys & (Keys.Control)) == (int)Keys.Control);

            // Should NOT trap this for mods. It's the explorer like default.
            if ((m.Msg != WM_KEYDOWN) || !(isLeft || isRight) || control || (selNode == null) || (!MultiSelect))
            {
                base.WndProc(ref m);
                return;
            }

            // Get Modifiers
            bool shift = ((int)(Control.ModifierKeys & (Keys.Shift)) == (int)Keys.Shift);

            // Shift with left or right still reaches this point but skips the block, so that
            // message is not passed to base and is dropped.
            if (!shift && !control)
            {
                // Update the node locally in case it gets changed during the MVC action.
                TreeNode tn = selNode;

                bool kids = tn.Nodes.Count > 0;

                if (isLeft)
                {
                    // Left on an expanded node collapses it; otherwise it moves to the parent. On
                    // a collapsed root node, neither applies, so control reaches the end of the
                    // method without calling base.
                    if (tn.IsExpanded)
                    {
                        tn.Collapse();
                        return; // Don't call base for non-explorer behavior.
                    }
                    else if (tn.Parent != null)
                    {
                        SelectedNode = tn.Parent;
                        return; // Don't call base.
                    }
                }
                else if (isRight)
                {
                    // Right expands first. A second Right on an expanded node with children moves
                    // to the first child, which is the next visible node.
                    if (!tn.IsExpanded)
                    {
                        tn.Expand();
                    }
                    else if (kids)
                    {
                        SelectedNode = tn.NextVisibleNode;
                    }
                    return; // Don't call base.
                }
            }
        }

        /// <summary>
        /// Handles the right click selection.
        /// </summary>
        /// <param name="e">Native Args.</param>
        protected override void OnMouseUp(MouseEventArgs e)
        {
            if (MultiSelect)
            {
                TreeNode t = GetNodeAt(e.X, e.Y);
                if (t != null)
                {
                    if (e.Button == MouseButtons.Left) 
                    {
                        // Clears any base selection that the mouse click left behind, so only this
                        // control's own highlighting shows.
                        base.SelectedNode = null;
                    }
                    else if (RightSelect && e.Button == MouseButtons.Right)
                    {
                        if (IsNodeSelected(t))
                        {
                            // Right-clicking inside the selection moves focus to that node without
                            // changing what is selected, so a context menu can act on the whole
                            // set.
                            ChangeSelectedNode(t);
                        }
                        else
                        {
                            TreeViewCancelEventArgs tvAtCa =
                            new TreeViewCancelEventArgs(t, false, TreeViewAction.ByMouse);
                            // Right-clicking outside the selection goes through the same path as a
                            // left click, with the modifier keys applied.
                            OnBeforeSelect(tvAtCa);
                        }
                    }
                }
            }

            base.OnMouseUp(e);
        }

        /// <summary>
        /// Used to control pointer dragging.
        /// </summary>
        /// <param name="e">Native Args.</param>
        protected override void OnItemDrag(ItemDragEventArgs e)
        {
            TreeNode n = (TreeNode)e.Item;
            // Dragging a node that is not selected selects it first, so the drag works on what the
            // user grabbed.
            if (!IsNodeSelected(n))
            {
                TreeViewCancelEventArgs tvAtCa =
                new TreeViewCancelEventArgs(n, false, TreeViewAction.ByMouse);
                OnBeforeSelect(tvAtCa);
            }

            base.OnItemDrag(e);
        }

        /// <summary>
        /// Used to control scrolling during dragdrop.
        /// </summary>
        /// <param name="drgevent">Native args.</param>
        protected override void OnDragOver(DragEventArgs drgevent)
        {
            Point p = new Point(drgevent.X, drgevent.Y);
            // Drag coordinates come in screen space, unlike GetNodeAt, which needs client
            // coordinates.
            p = this.PointToClient(p);

            TreeNode tn = GetNodeAt(p.X, p.Y);

            // Read before hoverNode changes, so a selected node that the drag leaves keeps its
            // selection highlight.
            bool today = IsNodeSelected(hoverNode);

            if (tn != null)
            {
                if (p.X > this.ClientRectangle.Left)
                    if (p.X < this.ClientRectangle.Right)
                    {
                        // Auto-scroll starts when the pointer is within half a row of the top or
                        // bottom edge. For example, with 16-pixel rows that is the first or last 8
                        // pixels.
                        int halfDistance = tn.Bounds.Height / 2;
                        if ((p.Y > this.ClientRectangle.Top) &&
                            (p.Y < this.ClientRectangle.Top + halfDistance) &&
                            (tn.PrevVisibleNode != null))
                        {
                            tn.PrevVisibleNode.EnsureVisible();
                        }
                        else
                        {
                            if (p.Y < this.ClientRectangle.Bottom)
                                if (p.Y > this.ClientRectangle.Bottom - halfDistance)
                                    if (tn.NextVisibleNode != null)
                                    {
                                        tn.NextVisibleNode.EnsureVisible();
                                    }
                        }
                    }

                if (hoverNode != tn)
                {
                    if ((hoverNode != null) && (!today))
                        UnhighlightNode(hoverNode);

                    // The drop target is highlighted like a selection; it is restored when the
                    // pointer moves to another node.
                    HighlightNode(tn);
                    hoverNode = tn;
                }
            }
            else
            {
                // When hoverNode is null here, UnhighlightNode ignores it.
                if (!today)
                    UnhighlightNode(hoverNode);

                hoverNode = null;
            }

            base.OnDragOver(drgevent);
        }

        /// <summary>
        /// Changes the highligt color to default.
        /// </summary>
        /// <param name="drgevent">Native args.</param>
        protected override void OnDragDrop(DragEventArgs drgevent)
        {
            // Remove color option.
            if ((hoverNode != null) && (!IsNodeSelected(hoverNode)))
                UnhighlightNode(hoverNode);

            base.OnDragDrop(drgevent);
        }

        /// <summary>
        /// Changes the highligt color around the treeview.
        /// </summary>
        /// <param name="drgevent">Native arguments.</param>
        protected override void OnDragEnter(DragEventArgs drgevent)
        {
            // As in OnDragOver, these coordinates are converted from screen space before they are
            // passed to GetNodeAt.
            Point p = this.PointToClient(new Point(drgevent.X, drgevent.Y));
            TreeNode tn = GetNodeAt(p.X, p.Y);

            if (tn != null)
            {
                if ((tn != hoverNode) && (hoverNode != null) && (!IsNodeSelected(hoverNode)))
                {
                    UnhighlightNode(hoverNode);
                }
                HighlightNode(tn);
                hoverNode = tn;
            }

            base.OnDragEnter(drgevent);
        }

        /// <summary>
        /// Gets rid of the color highlighting.
        /// </summary>
        /// <param name="e">Native Args</param>
        protected override void OnDragLeave(EventArgs e)
        {
            // Remove color option.
            if ((hoverNode != null) && (!IsNodeSelected(hoverNode)))
                UnhighlightNode(hoverNode);

            base.OnDragLeave(e);
        }

        /// <summary>
        /// Checks for node selection.
        /// </summary>
        /// <param name="node">Node to check</param>
        /// <returns>value indicating whether the node is selected.</returns>
        public bool IsNodeSelected(TreeNode node)
        {
            bool ret = false;

            if (node != null)
            {
                if (MultiSelect)
                {
                    // Membership is checked by hash code, so two nodes that share a hash code
                    // would be treated as the same node.
                    ret = selNodes.ContainsKey(node.GetHashCode());
                }
                else
                {
                    ret = (node == selNode);
                }
            }

            return ret;
        }
        #endregion

        #region Helpers
        /// <summary>
        /// Changes the selected node with NO false positive Selection events.
        /// </summary>
        /// <param name="toSelect">Node to select.</param>
        private void ChangeSelectedNode(TreeNode toSelect)
        {
            // selNode is assigned first, so code reacting to the base event already sees the new
            // focus node.
            selNode = toSelect;

            // The Selectnode call triggers base selection
            // events normally suppressed.
            doUnderlyingSelection = true;

            base.SelectedNode = toSelect;

            // If the base assignment or one of its handlers throws, the flag stays set.
            doUnderlyingSelection = false;
        }

        /// <summary>
        /// Returns the node's indent level in the tree.
        /// </summary>
        /// <param name="node">Node to get the level for.</param>
        /// <returns>Level of the node, or -1 for no node.</returns>
        private int GetNodeLevel(TreeNode node)
        {
            if (node == null)
            {
                return -1;
            }

            if (node.Parent == null)
            {
                return 0;
            }

            // Recursion depth equals the node's depth; roots are level 0.
            return 1 + GetNodeLevel(node.Parent);
        }

        /// <summary>
        /// Handles the shift-key operation of selecting everything between
        /// the clicked node and the startSelect node. 
        /// </summary>
        /// <param name="clicked">Node that was clicked.</param>
        /// <returns>End node of the range among the selected node's siblings.</returns>
        private TreeNode GetClosestNode(TreeNode clicked)
        {
            if (clicked == null)
            {
                return null;
            }

            // if the clicked node shares my parent. Return it.
            if (clicked.Parent == SelectedNode.Parent)
            {
                // A node under the same parent is the range end itself.
                return clicked;
            }

            // clicked and Selected(model) nodes
            TreeNode clickedmodel;
            TreeNode nodemodelsel;

            // Determine which node is high (root direction) and which is low (Leaf direction).
            int levelsel = GetNodeLevel(SelectedNode);
            int levelclicked = GetNodeLevel(clicked);

            clickedmodel = clicked;
            nodemodelsel = this.SelectedNode;
            TreeNodeCollection siblings = this.GetSiblingNodes(SelectedNode);

            // Get them to the same point.
            while (levelclicked > levelsel)
            {
                clickedmodel = clickedmodel.Parent;
                levelclicked--;
            }

            // Return the next node...
            if (clickedmodel.Parent == nodemodelsel.Parent)
            {
                // When the clicked node is below an earlier sibling, the range stops at the
                // sibling after that ancestor, because the clicked descendant lies after that
                // sibling in the visible order.
                if (clickedmodel.Index < nodemodelsel.Index)
                {
                    return GetSiblingNodes(clickedmodel)[clickedmodel.Index + 1];
                }
                return clickedmodel;
            }

            // Update local copies closer to their roots.
            while (levelsel > levelclicked)
            {
                nodemodelsel = nodemodelsel.Parent;
                levelsel--;
            }

            // Climbs both nodes together until they become siblings, to decide whether the click
            // lies above or below the focus node.
            while (levelsel >= 0)
            {
                // Find their roots...
                if (clickedmodel.Parent == nodemodelsel.Parent)
                    break;

                // Morph them.
                levelsel--;
                clickedmodel = clickedmodel.Parent;
                nodemodelsel = nodemodelsel.Parent;
            }

       

            // Return the closest possible selection (NOT relating to hierarchy, but sharing a level.
            if (clickedmodel.Index <= nodemodelsel.Index)
            {
                return siblings[0];
            }
            if (clickedmodel.Index > nodemodelsel.Index)
            {
                return siblings[siblings.Count-1];
            }

            return null;
        }

        /// <summary>
        /// Toggles highlighting of all selected nodes and optionally changes their Images, too.
        /// </summary>
        /// <param name="doHighlight">Boolean value indicating whether to highlight (true) or unhighlight (false).</param>
        /// <param name="alterImages">True to change the image along with the highlight.</param>
        private void HighlightSelection(bool doHighlight, bool alterImages)
        {
            if (selNodes.Count > 0)
            {
                foreach (TreeNodeW tnw in selNodes.Values)
                {
                    if (doHighlight)
                    {
                        HighlightNode(tnw.Node);
                    }
                    else
                    {
                        UnhighlightNode(tnw.Node);
                    }

                    // Images are changed only on real selection changes, not when focus comes or
                    // goes.
                    if (alterImages)
                    {
                        TreeNodeW.DoSelect(tnw, doHighlight);
                    }
                }
            }
        }

        /// <summary>
        /// Highlights the indicated node.
        /// </summary>
        /// <param name="node">Node to highlight.</param>
        private void HighlightNode(TreeNode node)
        {

            if (node != null)
            {
                // Without focus, selected nodes are drawn in the neutral control color, like
                // inactive selections in Explorer.
                if (this.Focused)
                {
                    node.BackColor = SystemColors.Highlight;
                    node.ForeColor = SystemColors.HighlightText;
                }
                else
                {
                    node.BackColor = SystemColors.Control;
                    node.ForeColor = this.ForeColor;
                }
            }
        }

        /// <summary>
        /// Unhighlights the indicated node.
        /// </summary>
        /// <param name="node">Node to unhighlight.</param>
        private void UnhighlightNode(TreeNode node)
        {
            if (node != null)
            {
                node.BackColor = this.BackColor;
                node.ForeColor = this.ForeColor;
            }
        }

        /// <summary>
        /// Checks for shared parents.
        /// </summary>
        /// <param name="n1">Node 1</param>
        /// <param name="n2">Node 2</param>
        /// <returns>True if the nodes have the same parent (including if they are identical), false otherwise.</returns>
        private bool SharedParent(TreeNode n1, TreeNode n2)
        {
            if ((n1 == null) || (n2 == null))
            {
                return (false);
            }

            // A node is treated as sharing a parent with itself, even at root level.
            if (n1 == n2)
            {
                return (true);
            }

            return (n1.Parent == n2.Parent);
        }

        /// <summary>
        /// Logic to determine whether the node selection choice should be made.
        /// </summary>
        /// <returns>True if the node should be toggled, false otherwise.</returns>
        private bool TogglePermitted(TreeNode n)
        {
            if (selNodes.Count < 1)
            {
                return true;
            }

            TreeNode tn = null;

            // Reads the last entry in the table. Any entry would do, because all selected nodes
            // share one parent.
            foreach (TreeNodeW t in selNodes.Values)
            {
                tn = t.Node;
            }

            return SharedParent(tn, n);
        }

        /// <summary>
        /// Returns the following sibling of the node in AddRange order.
        /// </summary>
        /// <param name="n">Sibling to n.</param>
        /// <param name="down">Get the subsequent if you are AddRanging downward or the prior otherwise.</param>
        /// <returns>sibling in question.</returns>
        private TreeNode GetFollowingSiblingNode(TreeNode n, bool down)
        {
            if (n == null)
            {
                return null;
            }

            TreeNode sib;

            int ix = n.Index;

            TreeNodeCollection col = GetSiblingNodes(n);

            if (down)
            {
                // Stops at the ends of the sibling list and returns null instead of wrapping
                // around, so Shift arrows stop there.
                if (ix + 1 >= col.Count)
                {
                    sib = null;
                }
                else
                {
                    sib = col[ix + 1];
                }

            }
            else
            {
                if (ix - 1 < 0)
                {
                    sib = null;
                }
                else
                {
                    sib = col[ix - 1];
                }
            }

            return sib;
        }


        /// <summary>
        /// Returns siblings which reside in the same parent.
        /// </summary>
        /// <param name="n">Node to get siblings nodes for.</param>
        /// <returns>Sibling nodes.</returns>
        private TreeNodeCollection GetSiblingNodes(TreeNode n)
        {
            if (n == null)
            {
                return null;
            }

            if (n.Parent == null)
            {
                // Root nodes are siblings through the control's top-level collection.
                return Nodes;
            }

            return n.Parent.Nodes;
        }
        #endregion

        #region static variables
        private const int WM_KEYDOWN = 0x0100;
        /// <summary>
        /// Virtual-key codes compared with WParam in WndProc.
        /// </summary>
        private static IntPtr VK_LEFT = (IntPtr)0x25;
        private static IntPtr VK_RIGHT = (IntPtr)0x27;
        #endregion
    }
}
