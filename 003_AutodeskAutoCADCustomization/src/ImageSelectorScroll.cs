/*
 * Wraps an ImageSelector and a vertical scroll bar so the grid fits the available width and
 * scrolls by whole rows. Setting ImageList initializes the selector once to learn the cell size.
 * Then resize picks the column count from the width left beside the 16-pixel scroll bar and
 * re-initializes only if the grid shape changed. Scrolling sets the selector's TopRow and repaints
 * it.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
    public class ImageSelectorScroll : System.Windows.Forms.UserControl
    {
        private System.Windows.Forms.ImageList imageList;
        private AutoCAD.Customization.ImageSelector imageSelector;
        private System.Windows.Forms.VScrollBar vScrollBar1;

        private System.ComponentModel.Container components = null;

        private const int kScrollBarWidth = 16;
        /// <summary>
        /// Used as both the horizontal and the vertical cell padding.
        /// </summary>
        private const int kSpacing = 8;

        public ImageSelectorScroll()
        {
            InitializeComponent();
        }

        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if (components != null)
                    components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.imageSelector = new AutoCAD.Customization.ImageSelector();
            this.vScrollBar1 = new System.Windows.Forms.VScrollBar();
            this.SuspendLayout();
            // 
            // imageSelector
            // 
            this.imageSelector.Dock = System.Windows.Forms.DockStyle.Left;
            this.imageSelector.Cursor = System.Windows.Forms.Cursors.Default;
            this.imageSelector.Location = new System.Drawing.Point(0, 0);
            this.imageSelector.Name = "imageSelector";
            this.imageSelector.Size = new System.Drawing.Size(160, 160);
            this.imageSelector.TabIndex = 0;
            // 
            // vScrollBar1
            // 
            this.vScrollBar1.Dock = System.Windows.Forms.DockStyle.Right;
            this.vScrollBar1.Location = new System.Drawing.Point(160, 0);
            this.vScrollBar1.Name = "vScrollBar1";
            this.vScrollBar1.Size = new System.Drawing.Size(16, 160);
            this.vScrollBar1.TabIndex = 1;
            this.vScrollBar1.Scroll += new System.Windows.Forms.ScrollEventHandler(this.vScrollBar1_Scroll);
            // 
            // ImageSelectorScroll
            // 
            this.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                           this.vScrollBar1,
                                                                           this.imageSelector});
            this.Name = "ImageSelectorScroll";
            this.Size = new System.Drawing.Size(180, 160);
            this.ResumeLayout(false);
        }
         #endregion

        /// <summary>
        /// Example: width 180 and 24-pixel cells leave 164 pixels, so 6 columns, and 40 images need
        /// 7 rows. Height 160 trimmed to whole rows is 144, which shows 6 rows, so the bar appears
        /// with Maximum 6 and LargeChange 6.
        /// </summary>
        protected void resize()
        {
            int selectedItemWidth = imageSelector.ItemWidth;
            int selectedItemHeight = imageSelector.ItemHeight;
            // Skips until Init has set a cell size, which also keeps the divisions below from
            // dividing by zero.
            if ((selectedItemWidth > 0) && (selectedItemHeight > 0))
            {
                int  viewWidth  = this.Width - kScrollBarWidth;
                int  viewHeight = this.Height;

                int  columns = viewWidth / selectedItemWidth;
                if (columns < 1)
                    columns = 1;
                int itemCount = imageList.Images.Count;
                int rows = itemCount / columns;
                if ((itemCount % columns) > 0)
                    rows++;
                if ((columns != imageSelector.ColumnCount) || (rows != imageSelector.RowCount))
                {
                    // A changed layout makes the old scroll position meaningless, so both the
                    // selector and the bar go back to the top.
                    imageSelector.TopRow = 0;
                    vScrollBar1.Value = 0;
                    imageSelector.Init(imageList, kSpacing, kSpacing, columns, rows);
                }

                viewWidth = columns * selectedItemWidth;
                viewHeight = viewHeight - (viewHeight % selectedItemHeight);

                int numItemsInView = viewHeight / selectedItemHeight;
                if (rows <= numItemsInView)
                    vScrollBar1.Visible = false;
                else
                {
                    vScrollBar1.Visible = true;
                    vScrollBar1.Minimum = 0;
                    vScrollBar1.Maximum = rows - 1;
                    vScrollBar1.SmallChange = 1;
                    vScrollBar1.LargeChange = numItemsInView;
                }
            }
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            resize();
        }

        #region Public properties
        public ImageSelector ImageSelector 
        {
            get { return imageSelector; }
        }
        public ImageList ImageList
        {
            get { return imageList; }
            set
            {
                imageList = value;
                if (imageList != null)
                {
                    int itemCount = imageList.Images.Count;
                    // A one-column Init sets ItemWidth and ItemHeight, which resize needs before
                    // it can choose the real column count.
                    imageSelector.Init(imageList, kSpacing, kSpacing, 1, itemCount);
                    resize();
                }
            }
        }
        #endregion

        /// <summary>
        /// NewValue is a row index because the bar's range runs from 0 to rows - 1 with SmallChange
        /// 1.
        /// </summary>
        private void vScrollBar1_Scroll(object sender, ScrollEventArgs e)
        {
            imageSelector.TopRow = e.NewValue;
            imageSelector.Invalidate();
        }
    }
}
