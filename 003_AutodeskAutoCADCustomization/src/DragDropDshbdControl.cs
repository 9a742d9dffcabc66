/*
 * A toolbar-button control for a dashboard panel, drawn from three image slices: a left cap, a
 * middle slice that stretches to fill the width, and a right cap. Drag-over, drop and mouse-move
 * handling are passed to DragDropPanelHelper along with this control. A left press repaints the
 * parent, draws the drag-source border and records the press point. A left release clears that
 * point and asks the parent DshbdPanelForm to select this button. Setting IsDragSource repaints
 * the control with or without a highlight frame.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
    internal class DragDropDshbdControl : UserControl, DshbdToolPanelItem, DragSourceItem
    {
        #region Designer changes

        private PictureBox leftPic;
        private PictureBox midPic;
        private PictureBox rightPic;
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// All three pictures are disabled, so Windows sends their mouse input to this control and
        /// its mouse and drag handlers receive it.
        /// </summary>
        private void InitializeComponent()
        {
            this.leftPic = new System.Windows.Forms.PictureBox();
            this.midPic = new System.Windows.Forms.PictureBox();
            this.rightPic = new System.Windows.Forms.PictureBox();
            ((System.ComponentModel.ISupportInitialize)(this.leftPic)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.midPic)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.rightPic)).BeginInit();
            this.SuspendLayout();
            // 
            // leftPic
            // 
            this.leftPic.Dock = System.Windows.Forms.DockStyle.Left;
            this.leftPic.Enabled = false;
            this.leftPic.Location = new System.Drawing.Point(2, 2);
            this.leftPic.Name = "leftPic";
            this.leftPic.Size = new System.Drawing.Size(28, 20);
            this.leftPic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.leftPic.TabIndex = 0;
            this.leftPic.TabStop = false;
            // 
            // midPic
            // 
            this.midPic.Dock = System.Windows.Forms.DockStyle.Fill;
            this.midPic.Enabled = false;
            this.midPic.Location = new System.Drawing.Point(30, 2);
            this.midPic.Name = "midPic";
            this.midPic.Size = new System.Drawing.Size(218, 20);
            this.midPic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.midPic.TabIndex = 1;
            this.midPic.TabStop = false;
            // 
            // rightPic
            // 
            this.rightPic.Dock = System.Windows.Forms.DockStyle.Right;
            this.rightPic.Enabled = false;
            this.rightPic.Location = new System.Drawing.Point(223, 2);
            this.rightPic.Name = "rightPic";
            this.rightPic.Size = new System.Drawing.Size(25, 20);
            this.rightPic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.rightPic.TabIndex = 2;
            this.rightPic.TabStop = false;
            // 
            // DragDropDshbdControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.rightPic);
            this.Controls.Add(this.midPic);
            this.Controls.Add(this.leftPic);
            this.Name = "DragDropDshbdControl";
            this.Padding = new System.Windows.Forms.Padding(2);
            this.Size = new System.Drawing.Size(250, 24);
            ((System.ComponentModel.ISupportInitialize)(this.leftPic)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.midPic)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.rightPic)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion

        private ToolbarItemBase m_tbItem;
        /// <summary>
        /// Point.Empty means no left-button press is in progress, and OnMouseUp resets it to that.
        /// OnMouseMove hands it to the helper by reference.
        /// </summary>
        private System.Drawing.Point mPreviousMousePoint = System.Drawing.Point.Empty;

        public ToolbarItemBase ToolbarItem { get { return m_tbItem; } }

        public DragDropDshbdControl()
        {
            InitializeComponent();
        }

        public DragDropDshbdControl(ToolbarItemBase tbItem, DshbdCtrlImageParts imageParts)
        {
            InitializeComponent();
            m_tbItem = tbItem;
            leftPic.Image = imageParts.LeftPart;
            midPic.Image = imageParts.MidPart;
            rightPic.Image = imageParts.RightPart;
            // Missing slices are hidden, so they take up no docking space and the middle slice
            // takes the freed width.
            if (leftPic.Image == null) leftPic.Hide();
            if (midPic.Image == null) midPic.Hide();
            if (rightPic.Image == null) rightPic.Hide();
        }

        protected override void OnDragEnter(DragEventArgs drgevent)
        {
            // Every effect is offered on entry; OnDragOver lets the helper decide what to show.
            drgevent.Effect = DragDropEffects.All;
            base.OnDragEnter(drgevent);

        }

        protected override void OnDragLeave(EventArgs e)
        {
            this.Refresh();
            base.OnDragLeave(e);

        }

        protected override void OnDragDrop(DragEventArgs drgevent)
        {
            base.OnDragDrop(drgevent);
            DragDropPanelHelper.OnDragDrop(this, drgevent);

        }

        protected override void OnDragOver(DragEventArgs e)
        {
            DragDropPanelHelper.OnDragOver(this, e);
            base.OnDragOver(e);

        }

        protected override void OnMouseDown(MouseEventArgs mevent)
        {
            base.OnMouseDown(mevent);
            if (mevent.Button == MouseButtons.Left)
            {
                // The parent repaints first, then the border is drawn on top, and Update paints
                // any pending invalid area at once rather than later.
                this.Parent.Refresh();
                DragDropPanelHelper.DrawSourceToolbarButtonBorder(this);
                mPreviousMousePoint = new Point(mevent.X, mevent.Y);
                this.Update();
            }


        }

        protected override void OnMouseMove(MouseEventArgs mevent)
        {
            DragDropPanelHelper.OnMouseMove(this, mevent, ref mPreviousMousePoint);
            base.OnMouseMove(mevent);
        }

        protected override void OnMouseUp(MouseEventArgs mevent)
        {
            // The point is cleared before the base handler runs, so any later move starts with no
            // press recorded.
            mPreviousMousePoint = Point.Empty;
            base.OnMouseUp(mevent);

            if (mevent.Button == MouseButtons.Left)
            {
                DshbdPanelForm form = this.Parent as DshbdPanelForm;
                form.SelectButton(this, m_tbItem, true);
            }

        }

        private bool m_bIsDragSource;
        public bool IsDragSource
        {
            get { return m_bIsDragSource; }
            set
            {
                // Repaint happens only when the value actually changes.
                if (m_bIsDragSource != value)
                {
                    m_bIsDragSource = value;
                    this.Refresh();
                }
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);

            if (!m_bIsDragSource)
                return;

            Rectangle rect = new Rectangle(Point.Empty, this.Size);
            // The 4-pixel pen is centred on the control's outer edge, so part of each stroke falls
            // outside the control and is clipped.
            using (System.Drawing.Pen pen = new System.Drawing.Pen(System.Drawing.SystemColors.Highlight, 4))
                e.Graphics.DrawRectangle(pen, rect);
        }

    }

    /// <summary>
    /// Holds the three slices for the control's constructor; any of them may be null, and that
    /// slice is then hidden.
    /// </summary>
    internal class DshbdCtrlImageParts
    {
        private Image leftPart;
        private Image midPart;
        private Image rightPart;

        public DshbdCtrlImageParts(Image left, Image mid, Image right)
        {
            leftPart = left;
            midPart = mid;
            rightPart = right;
        }

        public Image LeftPart { get { return leftPart; } }
        public Image MidPart { get { return midPart; } }
        public Image RightPart { get { return rightPart; } }
    }

}
