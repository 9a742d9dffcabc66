#region File Info and using declarations

using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using Autodesk.Gis.Map.Shared;

#endregion

namespace Autodesk.Gis.Map.Survey.UI.Controls
{
    /// <summary>
    /// Custom version of the TreeView.
    /// </summary>
    public class CustomTreeView : System.Windows.Forms.TreeView
    {
        #region Event Handler Declarations

        /// <summary>
        /// Used to stage the event handling required when a TreeNode is modified.
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">CustomTreeViewEventArgs</param>
        public delegate void ItemStateChangedEventHandler(object sender, CustomTreeViewEventArgs e);
        /// <summary>
        /// Raised through OnItemStateChanged, which forwards the sender it is given rather than
        /// this tree.
        /// </summary>
        [Category("Action")]
        public event ItemStateChangedEventHandler ItemStateChanged;
	    #endregion 

        #region Local Data
        /// <summary>
        ///  Image index for unchecked nodes
        /// </summary>
        private int uncheckedImageIndex = 0;
        /// <summary>
        ///  Image index for checked nodes
        /// </summary>
        private int checkedImageIndex = 1;
        /// <summary>
        ///  Image index for indeterminate nodes
        /// </summary>
        private int indeterminateImageIndex = 2;
        /// <summary>
        /// IContainer - required for use with WinForms designer
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Node icons. The constructor appends them to imgListBase, which is the list the tree
        /// actually uses.
        /// </summary>
        private ImageList imgListTree;
        private bool allowParentSelectWithNoElements = true;
        /// <summary>
        /// Base of the border color painted on WM_PAINT, darkened by 0.19 before use.
        /// </summary>
        private System.Drawing.Color themeColor = Color.Black; 
        #endregion Local Data

        /// <summary>
        /// Win32 message, key and custom-draw codes. NM_CUSTOMDRAW is -12 held as an unsigned value
        /// so it compares directly with the header's code.
        /// </summary>
        const int WM_PAINT = 0x0F;
        const int WM_KEYDOWN = 0x0100;
        const int WM_NOTIFY = 0x004E;
        const int WM_USER = 0x0400;
        const int VK_RETURN = 0x0D;
        const int VK_ESCAPE = 0x1B;
        const uint NM_CUSTOMDRAW = 0xFFFFFFF4;
        const int CDDS_PREPAINT = 0x00000001;
        const int CDDS_ITEMPREPAINT = 0x00010001;
        const int CDDS_ITEMPOSTPAINT = 0x00010002;
        const int CDRF_DODEFAULT = 0x00;
        const int CDRF_NOTIFYPOSTPAINT = 0x10;
        const int CDRF_NOTIFYITEMDRAW = 0x20;
        const int TVS_NOTOOLTIPS = 0x80;

        #region Constructors
        /// <summary>
        /// The copy must come after InitializeComponent, which creates both image lists.
        /// </summary>
        public CustomTreeView()
		{
			InitializeComponent();


            // Initialize the member data and fix
            // the explorer like borders
            BorderStyle = BorderStyle.FixedSingle;

            // If imgListBase holds only its three keyed check-state images at 0, 1 and 2, the
            // first node icon lands at index 3 and the sixth at 8.
            foreach (Image i in imgListTree.Images)
            {
                imgListBase.Images.Add(i);
            }
		}

        ImageList imgListBase;
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CustomTreeView));
            this.imgListBase = new System.Windows.Forms.ImageList(this.components);
            this.imgListTree = new System.Windows.Forms.ImageList(this.components);
            this.SuspendLayout();

            this.imgListBase.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgListBase.ImageStream")));
            this.imgListBase.TransparentColor = System.Drawing.Color.Transparent;
            this.imgListBase.Images.SetKeyName(0, "");
            this.imgListBase.Images.SetKeyName(1, "");
            this.imgListBase.Images.SetKeyName(2, "");

            this.imgListTree.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgListTree.ImageStream")));
            this.imgListTree.TransparentColor = System.Drawing.Color.Transparent;
            this.imgListTree.Images.SetKeyName(0, "survey_data_store_node_14x14.ico");
            this.imgListTree.Images.SetKeyName(1, "project_node_14x14.ico");
            this.imgListTree.Images.SetKeyName(2, "survey_node_14x14.ico");
            this.imgListTree.Images.SetKeyName(3, "point_group_node_14x14.ico");
            this.imgListTree.Images.SetKeyName(4, "points_node_14x14.ico");
            this.imgListTree.Images.SetKeyName(5, "unclassified_points_node_14x14.ico");
            // 
            // CustomTreeView
            // 
            this.CheckBoxes = true;
            this.ImageIndex = 0;
            this.ImageList = this.imgListBase;
            this.SelectedImageIndex = 0;
            this.ResumeLayout(false);

        }
        #endregion Constructors

        #region Window message handlers


        /// <summary>Provides low-level message parsing. 
        /// Handles Windows messages that are at a higher-level than those
        /// processed by WndProc.</summary>
        /// The target Message.
        /// <returns>True if the message was processed and we are done with it</returns>
        /// <remarks>
        /// <para>This method processes the ESC and ENTER keys when we are editing a node
        /// (that is, if edit-in-place editing is currently active).</para>
        /// </remarks>
        public override bool PreProcessMessage(ref Message m)
        {
            // If we are editing a node, and the edit box has keyboard focust
            if (SelectedNode != null && SelectedNode.IsEditing
                && m.Msg == WM_KEYDOWN)
            {
                IntPtr vk = m.WParam;
                if (vk.ToInt32() == VK_ESCAPE)
                {
                    // Escape key - terminate the edit and cancel the changes
                    // (Need to specify True as param to EndEdit to get this behavior.)
                    SelectedNode.EndEdit(true);
                    // Returning true consumes the key before the form's dialog-key handling, so
                    // Escape or Enter cannot reach a Cancel or Accept button while a label is
                    // being edited.
                    return true;
                }
                else if (m.WParam.ToInt32() == VK_RETURN)
                {
                    // Enter key - terminate the edit and save any changes typed into the node label
                    // (Need to specify False as param to EndEdit to get this behavior.)
                    SelectedNode.EndEdit(false);
                    return true;
                }
            }

            // All other messages, and any key while no label is being edited, take normal
            // processing.
            return base.PreProcessMessage(ref m);
        }

        #endregion

        #region Events

        /// <summary>
        /// Default Item State Changed Event Handler
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">CustomTreeViewEventArgs</param>
        public virtual void OnItemStateChanged(object sender, CustomTreeViewEventArgs e)
        {
            // Propagate the event to any subscribers
            if (ItemStateChanged != null)
            {
                ItemStateChanged(sender, e);
            }
        }
        #endregion
        #region Properties
        /// <summary>
        /// color of the borders
        /// </summary>
        public System.Drawing.Color ThemeColor
        {
            get { return themeColor; }
            set
            {
                themeColor = value;
                // Before the handle exists there is nothing to repaint. The first WM_PAINT picks
                // up the new color.
                if (IsHandleCreated)
                    Refresh();
            }
        }

        /// <summary>
        /// Craeted a way to access AfterCheck from this class.
        /// </summary>
        /// <param name="e">TreeViewEvents</param>
        internal void OnAfterCheckItem(TreeViewEventArgs e)
        {
            // Calls the base directly, so subscribers get AfterCheck without the override below
            // toggling the node again.
            base.OnAfterCheck(e);
        }

        [System.ComponentModel.DefaultValue(true)]
        public bool AllowParentSelectWithNoElements
        {
            get { return allowParentSelectWithNoElements; }
            set { allowParentSelectWithNoElements = value; }
        }

        /// <summary>
        /// Index of the image to use when a node is unchecked.
        /// </summary>
        /// <remarks>
        /// Value is updated to valid range if it falls outside the valid
        /// ImageList range.  The updated value can be any value that will fit into
        /// the ImageList.
        /// </remarks>
        [System.ComponentModel.DefaultValue(0)]
        public int UncheckedImageIndex
        {
            // Returns -1 whenever ImageList is null, whatever index is stored.
            get
            {
                //  Protect against the ImageList being null
                if (this.ImageList == null)
                    return -1;

                return (uncheckedImageIndex);
            }
            // Out-of-range values are clamped rather than rejected. With 9 images, 12 becomes 8
            // and -5 becomes -1. With an empty list, any non-negative value becomes 0.
            set
            {
                //  Validate the image - default to one of the boundries if it's out of range
                //    If we dont have any images use -1
                if (value >= this.ImageList.Images.Count)
                    value = Math.Max(0, this.ImageList.Images.Count - 1);
                else if (value < 0)
                    value = -1;  //  If we dont have any images, use -1

                // Change our setting - recreate only if absolutely needed
                //  to avoid invalidating the control.
                if (uncheckedImageIndex != value)
                {
                    uncheckedImageIndex = value;
                    // Only an actual change recreates the handle, which rebuilds the native
                    // control and repaints it.
                    if (this.IsHandleCreated) this.RecreateHandle();
                }
            }
        }

        /// <summary>
        /// Index of the image to use when a node is checked.
        /// </summary>
        /// <remarks>
        /// Value is updated to valid range if it falls outside the valid
        /// ImageList range.  The updated value can be any value that will fit into
        /// the ImageList.
        /// </remarks>
        [System.ComponentModel.DefaultValue(1)]
        public int CheckedImageIndex
        {
            get
            {
                //  Protect against the ImageList being null
                if (this.ImageList == null)
                    return -1;

                return (checkedImageIndex);
            }
            // Follows the same clamping and recreate rules as UncheckedImageIndex.
            set
            {
                //  Validate the image - default to one of the boundries if it's out of range
                //    If we dont have any images use -1
                if (value >= this.ImageList.Images.Count)
                    value = Math.Max(0, this.ImageList.Images.Count - 1);
                else if (value < 0)
                    value = -1;  //  If we dont have any images, use -1

                // Change our setting - recreate only if absolutely needed
                //  to avoid invalidating the control.
                if (checkedImageIndex != value)
                {
                    checkedImageIndex = value;
                    if (this.IsHandleCreated) this.RecreateHandle();
                }
            }
        }

        /// <summary>
        /// Index of the image to use when a node is in the indeterminate state.
        /// </summary>
        /// <remarks>
        /// Value is updated to valid range if it falls outside the valid
        /// ImageList range.  The updated value can be any value that will fit into
        /// the ImageList.
        /// </remarks>
        [System.ComponentModel.DefaultValue(2)]
        public int IndeterminateImageIndex
        {
            get
            {
                //  Protect against the ImageList being null
                if (this.ImageList == null)
                    return -1;


                return (indeterminateImageIndex);
            }
            // Follows the same clamping and recreate rules as UncheckedImageIndex.
            set
            {
                //  Validate the image - default to one of the boundries if it's out of range
                //    If we dont have any images use -1
                if (value >= this.ImageList.Images.Count)
                    value = Math.Max(0, this.ImageList.Images.Count - 1);
                else if (value < 0)
                    value = -1;  //  If we dont have any images, use -1

                // Change our setting - recreate only if absolutely needed
                //  to avoid invalidating the control.
                if (indeterminateImageIndex != value)
                {
                    indeterminateImageIndex = value;
                    if (this.IsHandleCreated) this.RecreateHandle();
                }
            }
        }
        #endregion Properties

        #region Painting Support Methods

        /// <summary>
        /// Paint the TreeNode.
        /// </summary>
        /// <param name="node">TreeNode.</param>
        /// <param name="gx">Graphics object.</param>
        private void PaintTreeNode(CheckTreeNode node, Graphics gx)
        {
            // Called at item post-paint, so it draws over what the control already painted for the
            // node.
            if (this.CheckBoxes)
            {
                //Move the rect and clear the background
                Rectangle nodeBounds = node.Bounds;
                // This is a 15x15 square 35 px left of the label and level with its top. A label
                // at X=60 gives a square over X 25..39.
                Rectangle visualRect = new Rectangle(nodeBounds.X - 35, node.Bounds.Y, 15, 15);

                Brush brush = new SolidBrush(BackColor);
                try
                {
                    // Clearing to BackColor first hides whatever was already drawn in the square
                    // before the box is painted.
                    gx.FillRectangle(brush, visualRect);
                }
                finally
                {
                    if (brush != null)
                    {
                        brush.Dispose();
                    }
                }

                // Draw nodelines, if enabled
                if (this.ShowLines)
                    DrawNodeLines(node, visualRect, gx);

                // Draw the checkbox images if enabled
                if (node.CheckboxVisible)
                {
                    // Indeterminate maps to the Pushed bit, which DrawCheckbox turns into the
                    // indeterminate image.
                    switch (node.CheckState)
                    {
                        case CheckState.Unchecked:
                            DrawCheckbox(visualRect, gx, ButtonState.Flat);
                            break;
                        case CheckState.Checked:
                            DrawCheckbox(visualRect, gx, ButtonState.Checked | ButtonState.Flat);
                            break;
                        case CheckState.Indeterminate:
                            DrawCheckbox(visualRect, gx, ButtonState.Pushed | ButtonState.Flat);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Function to draw the checkbox for a node.  If the ImageList is specified, and the
        /// ImageIndex's are valid, this function will use our supplied images for the 
        /// checkbox images.  Otherwise it will will default to the standard checkbox images.
        /// </summary>
        /// <param name="bounds">Bounding Rectangle</param>
        /// <param name="gx">Graphics object</param>
        /// <param name="buttonState">Button State</param>
        private void DrawCheckbox(Rectangle bounds, Graphics gx, ButtonState buttonState)
        {
            // Verify we have an ImageList and it has our images.  Otherwise, just
            // default back to the normal grey checkbox.
            if (this.ImageList == null || checkedImageIndex == -1 || uncheckedImageIndex == -1 ||
                indeterminateImageIndex == -1)
            {
                // A single index of -1 sends all three states back to the standard mixed checkbox,
                // not just the state that is missing.
                ControlPaint.DrawMixedCheckBox(gx, bounds, buttonState);
                return;
            }

            //  We want to draw a custom checkbox image.  From testing, I have determined the
            // size of the checkbox is 15x15.  Not sure if this is a universal truth, but it
            // is true for all 3 styles provided in XP.
            // OK, we're gonna draw...
            int imageIndex = -1;

            // Test for Unchecked first since ButtonState.Unchecked is equal to zero
            //  and any bit pattern will test true against it.
            imageIndex = uncheckedImageIndex;

            // Choose the correct image to use depending on the control's state
            if ((buttonState & ButtonState.Checked) == ButtonState.Checked)
                imageIndex = checkedImageIndex;
            // Tested last so that Pushed wins when Checked is also set.
            if ((buttonState & ButtonState.Pushed) == ButtonState.Pushed)
                imageIndex = indeterminateImageIndex;

            // If we've properly selected an image, paint it - otherwise just use the
            // Windows control.
            if (imageIndex > -1 && imageIndex < this.ImageList.Images.Count)
                ImageList.Draw(gx, bounds.X, bounds.Y, bounds.Width + 1, bounds.Height + 1,
                                    imageIndex);
            else
                ControlPaint.DrawMixedCheckBox(gx, bounds, buttonState);
        }

        /// <summary>
        /// Function to Draw the lines for a node.  Only needed for Treeviews with
        /// CheckBoxes and ShowLines properties set to true.
        /// </summary>
        /// <param name="node">TreeNode.</param>
        /// <param name="bounds">Bounding Rectangle</param>
        /// <param name="gx">Graphics object.</param>
        private void DrawNodeLines(CheckTreeNode node, Rectangle bounds, Graphics gx)
        {
            // Get the NodeLine type
            NodeLineType nlType = node.NodeLineType;

            if (nlType == NodeLineType.None)
                return;

            // Choose a pen with which to draw the lines
            using (Pen p = new Pen(SystemColors.ControlDark, 1.0F))
            {
                // Lines are drawn inside the checkbox square. A 15 px horizontal stub runs across
                // its middle at y+8. Expanded parents also get a vertical drop from y+8 to y+16.
                p.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot;

                // Draw the node line (horizontal)
                gx.DrawLine(p, new Point(bounds.X, bounds.Y + 8),
                                    new Point(bounds.X + 15, bounds.Y + 8));

                // If we are a parentnode, draw the continuation line
                if (nlType == NodeLineType.WithChildren && node.IsExpanded)
                    gx.DrawLine(p, new Point(bounds.X + 8, bounds.Y + 8),
                                            new Point(bounds.X + 8, bounds.Y + 16));
            }
        }
        #endregion Painting Support Methods

        /// <summary>
        /// Drives tree custom draw. Prepaint asks for per-item notifications, item prepaint asks
        /// for post-paint, and post-paint draws the checkbox for CheckTreeNode items. A zero return
        /// lets WndProc fall through to the base handler.
        /// </summary>
        private IntPtr HandleNotify(Message msg)
        {
            IntPtr retval = IntPtr.Zero;
            try
            {
                // Reads only the common header first. The larger custom-draw struct is marshalled
                // only for NM_CUSTOMDRAW.
                NativeMethods.NMHDR nmhdr = msg.GetLParam(typeof(NativeMethods.NMHDR)) as NativeMethods.NMHDR;
                if (nmhdr != null)
                {
                    if (nmhdr.code == NM_CUSTOMDRAW)
                    {
                        NativeMethods.NMTVCUSTOMDRAW nmcustomdraw = msg.GetLParam(typeof(NativeMethods.NMTVCUSTOMDRAW)) as NativeMethods.NMTVCUSTOMDRAW;
                        if (nmcustomdraw != null)
                        {
                            switch (nmcustomdraw.nmcd.dwDrawStage)
                            {
                                case CDDS_PREPAINT:
                                    retval = new IntPtr(CDRF_NOTIFYITEMDRAW);
                                    break;
                                case CDDS_ITEMPREPAINT:
                                    retval = new IntPtr(CDRF_NOTIFYPOSTPAINT);
                                    break;
                                case CDDS_ITEMPOSTPAINT:
                                    // dwItemSpec is the item handle. Nodes that are not
                                    // CheckTreeNode keep only their default drawing.
                                    CheckTreeNode checkTreeNode = TreeNode.FromHandle(this, nmcustomdraw.nmcd.dwItemSpec) as CheckTreeNode;
                                    if (checkTreeNode != null)
                                    {
                                        Graphics g = Graphics.FromHdc(nmcustomdraw.nmcd.hdc);
                                        try
                                        {
                                            // Paint Custom Treenode!
                                            this.PaintTreeNode(checkTreeNode, g);
                                            g.Dispose();
                                        }
                                        finally
                                        {
                                            if (g != null) ((IDisposable)g).Dispose();
                                        }
                                    }
                                    // CDRF_DODEFAULT is zero, so WndProc also passes this
                                    // notification on to the base.
                                    retval = new IntPtr(CDRF_DODEFAULT);
                                    break;
                            }
                        }
                    }
                }
            }
            catch (Exception) { }
            // Any exception above leaves retval zero, and the message then goes to default
            // handling.
            return retval;
        }

        protected override void WndProc(ref Message m)
        {
            // WinForms reflects child notifications back to the control at WM_USER + 0x1C00. Since
            // 0x0400 + 0x1C00 = 0x2000, a reflected WM_NOTIFY arrives as 0x204E.
            const int WM_REFLECT = WM_USER + 0x1C00;
            if (m.Msg == WM_REFLECT + WM_NOTIFY)
            {
                IntPtr wparam = m.WParam;
                // Only notifications whose WParam equals this tree's handle are handled here; the
                // rest go to the base.
                if (wparam.Equals(this.Handle))
                {
                    if (!m.LParam.Equals(IntPtr.Zero))
                    {
                        IntPtr retVal = HandleNotify(m);
                        if (!retVal.Equals(IntPtr.Zero))
                        {
                            m.Result = retVal;
                            // Returning here skips the base, so this result is what the control
                            // receives.
                            return;
                        }
                    }
                }
            }
            else if (m.Msg == WM_PAINT)
            {
                // The base paints the client area first so that the border drawn next lies on top.
                base.WndProc(ref m);

                // Get ourselves a window DC.
                IntPtr windowDC = NativeMethods.UnsafeNativeMethods.GetWindowDC(this.Handle);
                // Convert it to a Graphics object.
                Graphics g = Graphics.FromHdc(windowDC);
                // Paint the border our custom color.
                try
                {
                    Color borderColor = ControlPaint.Dark(themeColor, 0.19F);
                    // The window DC covers the whole window, so (0, 0, Width, Height) traces the
                    // outer edge, one pixel wide on each side.
                    Rectangle bounds = new Rectangle(0, 0, this.Width, this.Height);
                    ControlPaint.DrawBorder(g, bounds, borderColor, 1, ButtonBorderStyle.Solid,
                                                                                   borderColor, 1, ButtonBorderStyle.Solid,
                                                                                   borderColor, 1, ButtonBorderStyle.Solid,
                                                                                   borderColor, 1, ButtonBorderStyle.Solid);
                }
                finally
                {
                    if (g != null) ((IDisposable)g).Dispose();
                }

                // Release our window DC reference.
                NativeMethods.UnsafeNativeMethods.ReleaseDC(this.Handle, windowDC);
                // WM_PAINT is fully handled above. The final base call would paint a second time.
                return;
            }
            base.WndProc(ref m);
        }

        #region Overrides

        /// <summary>
        /// Listen for F2 keystroke and trigger a node edit.
        /// </summary>
        /// <param name="e">KeyEvent</param>
        protected override void OnKeyUp(KeyEventArgs e)
        {
            base.OnKeyUp(e);

            // F2 starts label editing on the selected node after base key handling has run.
            if (e.KeyCode == Keys.F2 && this.SelectedNode != null)
            {
                this.SelectedNode.BeginEdit();
            }
        }


        /// <summary>
        /// Override default handler for node checking.  Call our custom
        /// toggle handler if the node is checkable.
        /// </summary>
        /// <param name="e">TreeViewEventArgs</param>
        protected override void OnAfterCheck(TreeViewEventArgs e)
        {
            // Each AfterCheck that reaches this override toggles a checkbox-visible node before
            // the base raises the event to subscribers.
            TreeNode check_node = e.Node;
            if (check_node != null)
            {
                //only process the event if the node can have a checkbox
                CheckTreeNode node = check_node as CheckTreeNode;
                if (node != null && node.CheckboxVisible)
                {
                    ToggleNodeState(node);
                }
            }
            base.OnAfterCheck(e);
        }

        /// <summary>
        /// Handle the Toggling of Node state
        /// </summary>
        /// <param name="node">TreeNode</param>
        private void ToggleNodeState(CheckTreeNode node)
        {
            // A null node is ignored. An indeterminate node becomes Checked, since only Checked
            // inverts to Unchecked.
            if (node == null)
            {
                return;
            }
            //invert the check state.
            CheckState newState = (node.CheckState == CheckState.Checked) ?
                                                      CheckState.Unchecked : CheckState.Checked;


            //Update the TreeView while we work
            this.BeginUpdate();

            //Pass the CheckState to the node- causes entire tree to be 
            //scanned and modified
            node.SetCheckedState(newState);

            // Must pair with BeginUpdate above, or the tree stops redrawing.
            this.EndUpdate();
        }

        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams cp = base.CreateParams;
                // Turns off the native per-item tooltips for every handle created, including ones
                // rebuilt by RecreateHandle.
                cp.Style |= TVS_NOTOOLTIPS;
                return cp;
            }
        }
        #endregion Overrides
    }
}
