/*
 * Draws a grid of ImageList images and lets the user pick one with the mouse or keyboard, raising
 * ItemClick with the picked index row * columns + column. Init fixes the cell size and grid shape,
 * and the next paint renders the whole grid once into an off-screen bitmap. Later paints copy that
 * bitmap, shifted up by TopRow rows for scrolling, and overlay the hover cell. The hover cell is
 * kept in _nCoordX (column) and _nCoordY (absolute row, including rows scrolled off the top), with
 * -1 meaning none; mouse and key handlers update it and call Invalidate. A right-click menu
 * imports a BMP file into BitmapCache and pushes the updated list back to the ButtonControl.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.AutoCAD.Internal;

namespace Autodesk.AutoCAD.Customization {
    public delegate void ImageSelectorEventHandler(object sender, ImageSelectorEventArgs e);

    public class ImageSelector : System.Windows.Forms.UserControl {
        #region Public properties

        public int ItemWidth {
            get { return _nItemWidth; }
        }
        public int ItemHeight {
            get { return _nItemHeight; }
        }
        public int ColumnCount {
            get { return _nColumns; }
        }
        public int RowCount {
            get { return _nRows; }
        }
        #endregion

        #region Private variables

        /// <summary>
        /// Pre-rendered grid holding every icon, rebuilt by DelayedInit whenever needDelayedInit is
        /// set.
        /// </summary>
        protected Bitmap _Bitmap;
        protected ImageList _imageList;
        protected int _nItemWidth;              // Width of each item (including spacing)
        protected int _nItemHeight;             // Height of each item (including spacing)
        protected int _nRows;                   // Number of rows in the control
        protected int _nColumns;                // Number of columns in the control
        protected int _nHSpace;                 // Horizontal spacing between items
        protected int _nVSpace;                 // Vertical spacing between items

        protected int _nBitmapWidth  = 1;       // Width of the bitmap
        protected int _nBitmapHeight = 1;       // Height of the bitmap
        /// <summary>
        /// Both -1 means no hover cell; _nCoordY counts rows from the top of the whole grid, so the
        /// on-screen row is _nCoordY - TopRow.
        /// </summary>
        protected int _nCoordX       = -1;      // Item cursor point X coordinate
        protected int _nCoordY       = -1;      // Item cursor point Y coordinate
        /// <summary>
        /// Set by Init so the next OnPaint rebuilds _Bitmap; several Init calls in a row cost only
        /// one rebuild.
        /// </summary>
        protected bool needDelayedInit = true;

        /// <summary>
        /// True between mouse down and mouse up; it makes the hover icon draw one pixel lower-right
        /// and, with EnableDragDrop, lets a move start a drag.
        /// </summary>
        protected bool _bIsMouseDown;
        #endregion

        #region Public Variables
        /// <summary>
        /// BackgroundColor, HLinesColor and VLinesColor are read only in DelayedInit, so changes to
        /// them show after the next Init; BackgroundOverColor and BorderColor are also read on
        /// every paint.
        /// </summary>
        public Color BackgroundColor  = Color.FromArgb(255, 255, 255);
        public Color BackgroundOverColor = Color.FromArgb(241, 238, 231);
        public Color HLinesColor      = Color.FromArgb(222, 222, 222);
        public Color VLinesColor      = Color.FromArgb(165, 182, 222);
        public Color BorderColor      = Color.FromArgb(  0,  16, 123);
        #endregion

        #region Control variables
        public bool EnableDragDrop;
        private ContextMenuStrip contextMenuImage;
        private ToolStripMenuItem importImageToolStripMenuItem;
        /// <summary>
        /// Index of the first visible row, set by the scroll host; the bitmap is drawn TopRow *
        /// ItemHeight pixels higher.
        /// </summary>
        public int TopRow = 0;
        private System.ComponentModel.IContainer components;
        private Autodesk.Internal.Windows.ControlToolTip toolTip1 = new Autodesk.Internal.Windows.ControlToolTip();
        #endregion

        #region OnItemClick
        public event ImageSelectorEventHandler ItemClick;
        #endregion

        /// <summary>
        /// Double buffering with all painting done in WM_PAINT avoids flicker, since the grid is
        /// redrawn on every hover change; ResizeRedraw repaints whenever the size changes.
        /// </summary>
        public ImageSelector() {
            // This call is required by the Windows.Forms Designer.
            this.SetStyle(ControlStyles.DoubleBuffer, true);
            this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            this.SetStyle(ControlStyles.UserPaint, true);
            this.SetStyle(ControlStyles.ResizeRedraw, true);
            InitializeComponent();
        }

        #region Public methods

        /// <summary>
        /// Derives cell and bitmap size, where the extra pixel closes the last grid line. Example:
        /// 16x16 images with spacing 8, 5 columns and 3 rows give 24x24 cells and a 121x73 bitmap.
        /// The image list must be non-null; drawing waits for the next paint. Always returns true.
        /// </summary>
        public bool Init(ImageList imageList, int nHSpace, int nVSpace, int nColumns, int nRows)
        {
            _imageList = imageList;
            _nColumns = nColumns;
            _nRows = nRows;
            _nHSpace = nHSpace;
            _nVSpace = nVSpace;
            
            _nItemWidth = _imageList.ImageSize.Width + nHSpace;
            _nItemHeight = _imageList.ImageSize.Height + nVSpace;
            _nBitmapWidth = _nColumns * _nItemWidth + 1;
            _nBitmapHeight = _nRows * _nItemHeight + 1;
            Width = _nBitmapWidth;
            Height = _nBitmapHeight;
            needDelayedInit = true;
            return true;
        }

        /// <summary>
        /// Builds the off-screen grid: background, a vertical line at each column's left edge, a
        /// horizontal line at each row's top, the outer border, then each icon inset by half the
        /// spacing. Example: with 5 columns and 24-pixel cells and spacing 8, index 7 is row 1,
        /// column 2, drawn at (52, 28). Cells past Images.Count in the last row stay empty.
        /// </summary>
        private void DelayedInit() 
        {
            // Frees the previous grid bitmap before replacing it, since Init may have changed its
            // size.
            if (_Bitmap != null)
                _Bitmap.Dispose();
            _Bitmap = new Bitmap(_nBitmapWidth, _nBitmapHeight);
            Graphics graphics = Graphics.FromImage(_Bitmap);
            // background
            graphics.FillRectangle(new SolidBrush(BackgroundColor), 0, 0, _nBitmapWidth, _nBitmapHeight);
            // vertical lines
            for (int i = 0; i < _nColumns; i++)
                graphics.DrawLine(new Pen(VLinesColor), i * _nItemWidth, 0, i * _nItemWidth, _nBitmapHeight - 1);
            // horizontal lines
            for (int j = 0; j < _nRows; j++)
                graphics.DrawLine(new Pen(HLinesColor), 0, j * _nItemHeight, _nBitmapWidth -1, j * _nItemHeight);
            // border
            graphics.DrawRectangle(new Pen(BorderColor), 0, 0, _nBitmapWidth - 1, _nBitmapHeight - 1);

            // Draw all icons in image list
            // NOTE: We are drawing into the bitmap, not into the screen canvas
            for (int i = 0; i < _nColumns; i++)
                for (int j = 0; j < _nRows; j++)
                    if (j * _nColumns + i < _imageList.Images.Count)
                        _imageList.Draw(graphics, i * _nItemWidth + _nHSpace / 2, j * _nItemHeight + _nVSpace / 2, _imageList.ImageSize.Width, _imageList.ImageSize.Height, j * _nColumns + i);
            graphics.Dispose();
            needDelayedInit = false;
        }

        private void DrawIcons(Graphics canvas) {
            canvas.PageUnit = GraphicsUnit.Pixel;
            // Example: TopRow 2 with 24-pixel cells draws the bitmap at y = -48, hiding the first
            // two rows.
            int scrollOffset = -(TopRow * _nItemHeight);
            canvas.DrawImage(_Bitmap, 0, scrollOffset);
            // The hover cell is drawn only when it maps to an existing image, so hovering the
            // empty tail of the last row shows nothing.
            if (_nCoordX != -1 && _nCoordY != -1 && _nCoordY * _nColumns + _nCoordX < _imageList.Images.Count) {
                // Cursor point rectangle with a background color
                using (SolidBrush overBrush = new SolidBrush(BackgroundOverColor))
                    canvas.FillRectangle(overBrush, _nCoordX * _nItemWidth + 1, (_nCoordY - TopRow) * _nItemHeight + 1, _nItemWidth - 1, _nItemHeight - 1);

                // Icon at a cursor point
                if (_bIsMouseDown)
                    _imageList.Draw(canvas, _nCoordX * _nItemWidth + _nHSpace / 2 + 1, _nCoordY * _nItemHeight + _nVSpace / 2 + 1 + scrollOffset, _imageList.ImageSize.Width, _imageList.ImageSize.Height, _nCoordY * _nColumns + _nCoordX);
                else
                    _imageList.Draw(canvas, _nCoordX * _nItemWidth + _nHSpace / 2, _nCoordY * _nItemHeight + _nVSpace / 2 + scrollOffset, _imageList.ImageSize.Width, _imageList.ImageSize.Height, _nCoordY * _nColumns + _nCoordX);

                // Cursor point rectangle
                using (Pen borderPen = new Pen(BorderColor))
                    canvas.DrawRectangle(borderPen, _nCoordX * _nItemWidth, (_nCoordY - TopRow) * _nItemHeight, _nItemWidth, _nItemHeight);
            }
        }

        #endregion

        #region Paint Event Handler

        /// <summary>
        /// Rebuilds the grid bitmap when Init has run since the last paint, then draws it with the
        /// hover cell.
        /// </summary>
        protected override void OnPaint(PaintEventArgs pe) {
            if (needDelayedInit)
                DelayedInit();
            if (_Bitmap != null)
                DrawIcons(pe.Graphics);
            base.OnPaint(pe);
        }

        #endregion

        #region Mouse Event Hadlers

        /// <summary>
        /// Clears the hover cell so no highlight stays behind after the pointer leaves.
        /// </summary>
        protected override void OnMouseLeave(EventArgs ea) {
            base.OnMouseLeave(ea);
            _nCoordX = -1;
            _nCoordY = -1;

            // Repaint bitmap
            Invalidate();
            toolTip1.Close(!Visible);
        }
        #endregion

        #region Keyboard Event Hadlers

        protected override void OnKeyDown(KeyEventArgs kea) {
            // A key press with no hover cell only places the cursor on column 0 of the top visible
            // row; the key itself is not acted on.
            if (_nCoordX == -1 || _nCoordY == -1) {
                _nCoordX = 0;
                _nCoordY = TopRow;

                // Repaint bitmap
                Invalidate();

                return;
            }

            switch (kea.KeyCode) {
                case Keys.Down:     // Move cursor point down one cell
                    // Arrow movement is clamped to the grid, and Up stops at TopRow, the first
                    // visible row.
                    if (_nCoordY < _nRows - 1) {
                        _nCoordY++;
                        Invalidate();
                    }
                    break;
                case Keys.Up:       // Move cursor point up one cell
                    if (_nCoordY > TopRow) {
                        _nCoordY--;
                        Invalidate();
                    }
                    break;
                case Keys.Right:    // Move cursor point right one cell
                    if (_nCoordX < _nColumns - 1) {
                        _nCoordX++;
                        Invalidate();
                    }
                    break;
                case Keys.Left:     // Move cursor point left one cell
                    if (_nCoordX > 0) {
                        _nCoordX--;
                        Invalidate();
                    }
                    break;
                case Keys.Return:   // Selects icons at cursor position
                case Keys.Space:
                    // Selection fires ItemClick and clears the cursor only when a handler is
                    // attached and the index is inside the image list.
                    int selected = _nCoordY * _nColumns + _nCoordX;
                    if (ItemClick != null && selected >= 0 && selected < _imageList.Images.Count) {
                        ItemClick(this, new ImageSelectorEventArgs(selected));
                        _nCoordX = -1;
                        _nCoordY = -1;
                        Invalidate();
                    }
                    break;
                case Keys.Escape:
                    _nCoordX = -1;
                    _nCoordY = -1;
                    Invalidate();
                    break;
                case Keys.PageDown:
                case Keys.PageUp:
                case Keys.End:
                case Keys.Home:
                // Paging keys and all other keys are ignored.
                default:
                    return;
            }
        }
        #endregion

        #region MouseMove & MouseDown & MouseUp Event Handlers

        protected override void OnMouseMove(MouseEventArgs mea) {
            // Guards the divisions below; both sizes stay 0 until Init runs.
            if (_nItemWidth != 0 && _nItemHeight != 0) {
                // Store current CursorPoint if it was moved
                if (mea.X / _nItemWidth != _nCoordX || mea.Y / _nItemHeight != _nCoordY - TopRow) {
                    _nCoordX = mea.X / _nItemWidth;
                    _nCoordY = mea.Y / _nItemHeight + TopRow;

                    // Repaint bitmap
                    Invalidate();
                }
                // While the mouse is captured after a press, moves outside the client area still
                // arrive here and clear the hover cell.
                if (ClientRectangle.Contains(new Point(mea.X, mea.Y))) {
                    int imageNumber  =  _nCoordY * _nColumns + _nCoordX;
                    // The grandparent must be a ButtonControl (selector inside ImageSelectorScroll
                    // inside ButtonControl), otherwise the cast throws; a cell past the last image
                    // gets a null name.
                    String imageName  = ((ButtonControl)Parent.Parent).getImageName(imageNumber);
                    toolTip1.Content = imageName;
                    toolTip1.Show();
                    // With EnableDragDrop and the button held, a move over an image starts a drag
                    // carrying the index as text and the bitmap. DoDragDrop returns when the drag
                    // ends, and clearing _bIsMouseDown keeps the same press from starting a second
                    // drag.
                    if (EnableDragDrop && _bIsMouseDown && imageNumber < _imageList.Images.Count) {
                        DataObject dataObject = new DataObject();
                        dataObject.SetData(DataFormats.Text, imageNumber.ToString());
                        dataObject.SetData(DataFormats.Bitmap, _imageList.Images[imageNumber]);
                        DoDragDrop(dataObject, DragDropEffects.Copy | DragDropEffects.Move);
                        _bIsMouseDown = false;
                    }
                } else {
                    _nCoordX = -1;
                    _nCoordY = -1;
                    Invalidate();
                }
            }
            base.OnMouseMove(mea);
        }

        /// <summary>
        /// Only records the press and repaints so the hover icon looks pressed; selection happens
        /// on release.
        /// </summary>
        protected override void OnMouseDown(MouseEventArgs mea) {
            base.OnMouseDown(mea);
            _bIsMouseDown = true;
            Invalidate();
        }

        protected override void OnMouseUp(MouseEventArgs mea) {
            base.OnMouseUp(mea);
            _bIsMouseDown = false;

            // Call OnClick event
            int selected = _nCoordY * _nColumns + _nCoordX;
            // With no hover cell both coordinates are -1 and the index is negative (-6 with 5
            // columns), so nothing happens. A right button opens the import menu instead of
            // selecting; both paths need an ItemClick handler attached.
            if (ItemClick != null && selected >= 0 && selected < _imageList.Images.Count) {
                if (mea.Button == MouseButtons.Right) {
                    contextMenuImage.Show(this, mea.Location);
                } else {
                    ItemClick(this, new ImageSelectorEventArgs(selected));
                }
            }
        }
        #endregion

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(ImageSelector));
            this.components = new System.ComponentModel.Container();
            this.contextMenuImage = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.importImageToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.contextMenuImage.SuspendLayout();
            this.SuspendLayout();
            // 
            // contextMenuImage
            // 
            this.contextMenuImage.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.importImageToolStripMenuItem});
            this.contextMenuImage.Name = "contextMenuStrip1";
            this.contextMenuImage.Size = new System.Drawing.Size(153, 48);
            // 
            // importImageToolStripMenuItem
            // 
            this.importImageToolStripMenuItem.Name = "importImageToolStripMenuItem";
            this.importImageToolStripMenuItem.Size = new System.Drawing.Size(152, 22);
            this.importImageToolStripMenuItem.Text =
                resources.GetString("ImageSelector.ImportImageMenuItem");
            this.importImageToolStripMenuItem.Click += new System.EventHandler(this.importImageToolStripMenuItem_Click);
            // 
            // ImageSelector
            // 
            this.Name = "ImageSelector";
            this.contextMenuImage.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Lets the user add a BMP to BitmapCache, then hands the cache's ImageList and ids to the
        /// ButtonControl so the grid is rebuilt including the new image.
        /// </summary>
        private void importImageToolStripMenuItem_Click(object sender, EventArgs e) {
            OpenFileDialog openFileDlg = new OpenFileDialog();
            openFileDlg.Filter = "BMP(*.bmp)|*.bmp";
            openFileDlg.RestoreDirectory = true;
            openFileDlg.InitialDirectory = Autodesk.AutoCAD.Internal.Utils.IconFilePath();

            if (openFileDlg.ShowDialog() == DialogResult.OK) {
                string fileName = openFileDlg.FileName.Trim();
                // Must be able to open and store a large bitmap image in order to access the 
                // Width and Height properties.
                if (fileName == "" || fileName.Length <= 4)
                    return;
                // Only the last four characters are compared after upper-casing, so .bmp and .BMP
                // both pass; names of four characters or fewer were already rejected.
                string ext = fileName.Substring(fileName.Length - 4).ToUpper();
                if (ext != ".BMP")
                    return;

                // A file that cannot be read as an image makes the Bitmap constructor throw
                // ArgumentException, which is caught so the import simply does nothing.
                try {
                    Bitmap bitmap = new Bitmap(fileName);
                    BitmapCache.AddImage(bitmap, fileName);
                    if (Autodesk.AutoCAD.Customization.MainForm.mainTab.ButtonControl != null) {
                        Autodesk.AutoCAD.Customization.MainForm.mainTab.ButtonControl.SetImageList(BitmapCache.ImageList, BitmapCache.ResourceIds);
                    }
                } catch (ArgumentException) { }
            }
        }
        #endregion
    }

    #region ImageSelectorEventArgs
    /// <summary>
    /// SelectedItem is the grid index row * columns + column, which ButtonControl uses to index its
    /// resource id list.
    /// </summary>
    public class ImageSelectorEventArgs : EventArgs {
        public int SelectedItem;

        public ImageSelectorEventArgs(int selectedItem) {
            SelectedItem = selectedItem;
        }
    }
    #endregion
}
