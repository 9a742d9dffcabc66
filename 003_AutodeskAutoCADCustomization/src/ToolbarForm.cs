/*
 * Shows one toolbar as a small floating tool window that sits over a preview dialog, with one
 * drag-and-drop control for each toolbar item. PreviewInit rebuilds the controls from the
 * toolbar's item list, resizeWorker wraps them into rows, sizes the window and centres it in the
 * preview's client area, and SelectButton focuses a control and can highlight the item in the
 * owner's tree. The three control subclasses pass their drag and mouse events to the static
 * DragDropHelper. That helper draws insertion markers, moves items, inserts dropped commands or
 * tree nodes, and removes an item dragged outside the window. After any change to the toolbar,
 * UpdatePreview rebuilds, lays out and reselects, so the order of the window's controls keeps
 * matching the order of the toolbar's items.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;
using Autodesk.AutoCAD.Internal;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// A borderless-feeling tool window owned by the preview dialog; it cannot be dragged by its
    /// caption and only moves through setLocation.
    /// </summary>
    public class ToolbarForm : Form
    {
        /// <summary>
        /// Horizontal gap added after each control during layout; zero packs controls edge to edge.
        /// </summary>
        private const int kSpacing = 0;
        /// <summary>
        /// Padding added to the right and bottom of the form, and reserved on the right of the
        /// available row width.
        /// </summary>
        private const int kRightEdge = 4;
        /// <summary>
        /// Height allowed for the tool-window caption when the form height is computed from the row
        /// count.
        /// </summary>
        private const int kTitleHeight = 22;
        private const int kVertScrollBarWidth = 16;
        /// <summary>
        /// Position the form is pinned to; any location change not made through setLocation is
        /// reverted to this point.
        /// </summary>
        private Point m_location;
        /// <summary>
        /// Owner position seen at the last owner move, used to compute how far the owner travelled.
        /// </summary>
        private Point mOldOwnerLocation;
        /// <summary>
        /// Preview dialog client area in screen coordinates, shrunk by 2 pixels per side;
        /// resizeWorker lays out and centres within it.
        /// </summary>
        private Rectangle m_rect;
        private System.ComponentModel.Container components;
        private Toolbar m_toolbar;
        /// <summary>
        /// Toolbar item of the last control selected through SelectButton; cleared whenever the
        /// controls are rebuilt.
        /// </summary>
        private ToolbarItemBase m_selected;
        private ToolbarPreview m_toolbarPreview;

        /// <summary>
        /// Owner must be non-null, because its Location is read and its LocationChanged event is
        /// hooked here; the hook is removed again in Dispose.
        /// </summary>
        public ToolbarForm(Form owner, ToolbarPreview preview)
        {
            InitializeComponent();
            Owner = owner;
            m_toolbarPreview = preview;
            LocationChanged += new EventHandler(ToolbarForm_LocationChanged);
            this.mOldOwnerLocation = Owner.Location;
            Owner.LocationChanged += new EventHandler(this.ToolbarPreview_LocationChanged);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Unsubscribing with a new delegate works because delegates compare equal by target
            // and method, so this removes the handler added in the constructor.
            if (disposing)
            {
                if (Owner != null)
                    Owner.LocationChanged -= new EventHandler(this.ToolbarPreview_LocationChanged);
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // ToolbarForm
            // 
            this.AllowDrop = true;
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(292, 37);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ToolbarForm";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.VScroll = false;
            this.HScroll = false;
            this.AutoScroll = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Win32 codes for a left or right mouse press in the non-client area, such as the caption.
        /// </summary>
        const int WM_NCLBUTTONDOWN = 0xA1;
        const int WM_NCRBUTTONDOWN = 0xA4;

        protected override void WndProc(ref Message m)
        {
            // Dropping these presses means the caption cannot start a window drag or open the
            // system menu, so the user cannot move the form away from the preview.
            if (m.Msg == WM_NCLBUTTONDOWN || m.Msg == WM_NCRBUTTONDOWN)
                return;
            base.WndProc(ref m);
        }
        #endregion
        protected override void OnMouseDown(MouseEventArgs mevent)
        {
            base.OnMouseDown(mevent);
        }

        /// <summary>
        /// Unhooks the location handler while moving, so that setting Location does not re-enter
        /// ToolbarForm_LocationChanged and snap back, then records the new pinned point.
        /// </summary>
        private void setLocation(Point p)
        {
            this.LocationChanged -= new EventHandler(ToolbarForm_LocationChanged);
            m_location = Location = p;
            this.LocationChanged += new EventHandler(ToolbarForm_LocationChanged);
        }

        /// <summary>
        /// Undoes any move not made by setLocation by restoring the pinned point.
        /// </summary>
        private void ToolbarForm_LocationChanged(object sender, EventArgs e)
        {
            setLocation(m_location);
        }

        private void ToolbarPreview_LocationChanged(object sender, EventArgs e)
        {
            //
            // The form is a dependant window of the toolbar preview dialog. Whenever
            // the toolbar preview dialog is moved on screen, we wants to move the toolbar
            // customization form relatively so that it always appears on top of the toolbar
            // preview
            //

            // Calculate the amount that the owner moved
            int offsetX = Owner.Location.X - this.mOldOwnerLocation.X;
            // Example: the owner moves from (100,100) to (130,90), giving an offset of (30,-10); a
            // form pinned at (200,150) is then moved to (230,140).
            int offsetY = Owner.Location.Y - this.mOldOwnerLocation.Y;

            // Remember the current owner location
            this.mOldOwnerLocation = Owner.Location;

            // Calculate the new desired location
            Point nextPoint = m_location;
            // Offsets the pinned point, not the current Location, so the form keeps its place
            // relative to the preview.
            nextPoint.Offset(offsetX, offsetY);

            // Move the toolbar form
            setLocation(nextPoint);
        }

        /// <summary>
        /// Height of one layout row: 16+4=20 with small icons or 32+4=36 with large icons. Buttons,
        /// separators and combos are sized from this value.
        /// </summary>
        private int height()
        {
            int size = (Utils.CUIIsUsingSmallIcon()) ? 16 : 32;
            return size + 4;
        }

        /// <summary>
        /// Item of the control last selected with a non-null control; used to restore the selection
        /// after a rebuild.
        /// </summary>
        internal ToolbarItemBase Selected
        {
            get
            {
                return m_selected;
            }
        }

        /// <summary>
        /// Lays the controls out left to right and wraps to a new row when the next one would pass
        /// the available width. It then sizes the form to the widest row plus the caption, and
        /// centres it in the preview area. Example with small icons, m_rect.Width 104 and 21-wide
        /// buttons: the available width is 100, and buttons go at x 0, 21, 42 and 63. The fifth
        /// would end at 105, so it wraps to y 20. The form becomes 88 wide and 22+2*20+4=66 high.
        /// </summary>
        internal void resizeWorker()
        {
            // Get the update bounds of the Toolbar preview dialog
            Rectangle previewDlgBounds = m_toolbarPreview.ClientRectangle;

            // Convert to screen coordinates
            previewDlgBounds.Location = m_toolbarPreview.PointToScreen(previewDlgBounds.Location);

            // Shrink
            previewDlgBounds.Inflate(-2, -2);

            // Remember
            m_rect = previewDlgBounds;

            // Spacing only matters when there are controls to separate.
            int inc = (this.Controls.Count > 0) ? kSpacing : 0;
            int availableWidth = m_rect.Width - kRightEdge;
            bool hasScrollBar = false;
            if (hasScrollBar)
                availableWidth = m_rect.Width - (kRightEdge + kVertScrollBarWidth);
            int xMax = 0;
            int x = 0;
            int y = 0;
            // Row height, from height(); the same variable is reused below for the total form
            // height.
            int labelHeight = this.height();
            // The form is never narrower than two row-heights, even with no controls or a very
            // short row.
            int minFormWidth = labelHeight + labelHeight; // 2 buttons
            int rows = 1;

            foreach (Control ctrl in Controls)
            {
                // The 0 < x test keeps a control that is wider than the available width on the
                // current empty row instead of wrapping before it, so each row holds at least one
                // control.
                if (0 < x && availableWidth < (x + ctrl.Width))
                {
                    x = 0;
                    y += labelHeight;
                    ++rows;
                }

                ctrl.Location = new Point(x, y);
                x += ctrl.Width + inc;
                // Tracks the right edge of the widest row seen so far as the form width.
                if (minFormWidth < x)
                    minFormWidth = x;
            }

            // Total content height: caption plus one row height per row.
            labelHeight = (kTitleHeight + rows * labelHeight);
            if (labelHeight > m_rect.Height)
            {
                if (labelHeight > m_rect.Height)
                {
                    // When the rows do not fit the preview area, the area is grown to fit them and
                    // the preview is asked for a minimum height of that value plus 40, so the
                    // dialog can make room.
                    m_rect.Height = labelHeight;
                    m_toolbarPreview.SetMinimumHeight(labelHeight + 40);
                }
            }

            minFormWidth += kRightEdge;
            base.Size = new Size(minFormWidth, labelHeight + kRightEdge);

            // Centres horizontally when the form is narrower than the area, otherwise aligns it to
            // the area's left edge. Example: area X 500 and width 300 with form width 88 gives
            // 500+(212/2)=606.
            int formX = (minFormWidth >= m_rect.Width) ? m_rect.Location.X :
                m_rect.Location.X + ((m_rect.Width - minFormWidth) / 2);
            // Same rule vertically: centred when shorter than the area, otherwise top-aligned.
            int formY = (labelHeight >= m_rect.Height) ? m_rect.Location.Y :
                m_rect.Location.Y + ((m_rect.Height - labelHeight) / 2);

            // Goes through setLocation so that the pinned point follows this move and later owner
            // moves offset from it.
            setLocation(new Point(formX, formY));
        }

        public Toolbar Toolbar
        {
            set
            {
                m_toolbar = value;
            }
            get
            {
                return m_toolbar;
            }
        }

        /// <summary>
        /// A null item clears the active control through the three-argument overload; a non-null
        /// item is looked up among the controls without touching the tree.
        /// </summary>
        public void SelectButton(ToolbarItemBase tbb)
        {
            if (tbb != null)
                SelectButton(tbb, false);
            else
                SelectButton(null, tbb, false);
        }

        /// <summary>
        /// Selects the first control whose item is the same object as tbb. If no control matches,
        /// nothing happens and Selected keeps its old value.
        /// </summary>
        public void SelectButton(ToolbarItemBase tbb, bool updateTree)
        {
            foreach (Control c in Controls)
            {
                DragDropToolbarBase tb = c as DragDropToolbarBase;
                // Separators, buttons and combos all implement DragDropToolbarBase, so any kind of
                // item can be matched.
                if (tb != null && (tb.ToolbarItem == tbb))
                {
                    SelectButton(c, tbb, updateTree);
                    break;
                }
            }
        }

        /// <summary>
        /// Activates the owner, then either clears the active control (null c) or focuses c and
        /// records tbb as Selected.
        /// </summary>
        public void SelectButton(Control c, ToolbarItemBase tbb, bool updateTree)
        {
            if (Owner != null)
                Owner.Activate();

            // With a null control the selection is cleared in the UI only; m_selected is left as
            // it was.
            if (c == null)
            {
                if (Controls.Count > 0)
                    Controls[0].GetContainerControl().ActiveControl = null;
                return;
            }

            c.Select();
            m_selected = tbb;

            // Update the highlight inside the tree view
            if (updateTree)
            {
                // Tree highlighting goes through the owner as a MainForm, so updateTree is meant
                // for when the form is owned by the main customization window.
                MainForm mf = Owner as MainForm;
                mf.SelectToolbarItemInTree(m_toolbar, tbb);
            }
        }

        /// <summary>
        /// Order matters: the controls are rebuilt first, then laid out, and only then searched for
        /// the item to select, because the old controls were disposed.
        /// </summary>
        public void UpdatePreview(ToolbarItemBase selected)
        {
            PreviewInit(m_toolbar);
            resizeWorker();
            SelectButton(selected, true);
        }

        /// <summary>
        /// Replaces all controls with one control per toolbar item, in item order. A null toolbar
        /// leaves the form unchanged. Every branch below adds exactly one control, which keeps
        /// control index and item index aligned for OnDragDrop.
        /// </summary>
        internal void PreviewInit(Toolbar toolbar)
        {
            if (toolbar == null)
            {
                return;
            }

            m_toolbar = toolbar;
            Text = toolbar.Name;
            clearControls();
            // The previous selection pointed at a disposed control's item, so it is forgotten
            // here; callers reselect afterwards.
            m_selected = null;

            CustomizationSection custSection = m_toolbar.CustomizationSection;

            foreach (object tbItem in m_toolbar.ToolbarItems)
            {
                if (tbItem is ToolbarButton)
                {
                    //Only button can be present in the toolbar. Separators are derived from ToolbarButton.
                    ToolbarButton item = (ToolbarButton)tbItem;

                    if (item.IsSeparator)
                    {
                        addSeparator(item);
                    }
                    else
                    {
                        // The button's image comes from its macro, small or large according to the
                        // current icon mode.
                        Macro largeImageButtonMacro = custSection.getMacroForToolbarButton(item);
                        Bitmap bitmap = (Utils.CUIIsUsingSmallIcon()) ? largeImageButtonMacro.SmallImageBitmap : largeImageButtonMacro.LargeImageBitmap;
                        addButton(bitmap, item);
                    }
                }
                else if (tbItem is ToolbarControl)
                {
                    // Toolbar controls become combo boxes with no entries, so they show only as a
                    // placeholder of the right width.
                    addCombo(tbItem as ToolbarItemBase);
                }
                else if (tbItem is ToolbarFlyout)
                {
                    // Flyout gets own icon
                    ToolbarFlyout tbFlyout = tbItem as ToolbarFlyout;
                    string smallImageName, largeImageName;
                    // Resolves the flyout's image names, following referenced toolbars if the
                    // flyout does not use its own icon.
                    getToolbarImageForFlyout(tbFlyout, out smallImageName, out largeImageName);
                    // Both names are needed to load an image; otherwise the flyout shows as an
                    // imageless button.
                    if ((smallImageName != null) && (largeImageName != null))
                        addButton(getStandaloneOrCustomResourceDllBitmap(custSection, smallImageName, largeImageName), tbFlyout);
                    else
                        addButton(null, tbFlyout);
                }
                else
                {
                    //Just to get some displayable UI so that user doesnot get a plain black box
                    addButton(null, null);
                }
            }
        }

        /// <summary>
        /// Does not rebuild the controls; PreviewInit must already have filled them for the current
        /// toolbar.
        /// </summary>
        internal void displayToolbar(ToolbarItemBase selectButton)
        {
            resizeWorker();
            SelectButton(selectButton);
            Show();
        }

        /// <summary>
        /// A 2-pixel sunken vertical bar, three pixels taller than a row, that still carries its
        /// item so it can be dragged, matched and removed like a button.
        /// </summary>
        private void addSeparator(ToolbarButton tb)
        {
            Label separator = new DragDropToolbarButtonSeparator(tb);
            separator.Width = 2;
            separator.Height = height()+3;
            separator.BorderStyle = BorderStyle.Fixed3D;
            Controls.Add(separator);
        }

        private void addButton(Bitmap bitmap, ToolbarItemBase tbItem)
        {
            // A flat square button one pixel larger than the row height, so the icon sits centred
            // with a small margin.
            Button tb = new DragDropToolBarButton(tbItem);
            tb.FlatStyle = FlatStyle.Flat;
            tb.FlatAppearance.BorderSize = 0;
            tb.AllowDrop = true;
            tb.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
            tb.Width = tb.Height = height()+1;
            if (bitmap != null)
            {
                // The button gets a transparent copy at 16x16 or 32x32. clearControls disposes
                // this image together with the button.
                tb.Image = BitmapManipulator.MakeTransparentBitmapCopy(
                            bitmap,
                            MainForm.IsUsingSmallImage ? new Size(16, 16) : new Size(32, 32)
                        );
            }

            Controls.Add(tb);
        }

        /// <summary>
        /// A combo box standing in for a toolbar control item.
        /// </summary>
        private void addCombo(ToolbarItemBase tbItem)
        {
            Control tb = new DragDropToolBarComboBox(tbItem);
            tb.AllowDrop = true;
            ((ComboBox)tb).Items.Clear();
            // Four row-cells wide: 4*(20+2)=88 pixels with small icons, or 4*(36+2)=152 with large
            // icons.
            tb.Width = 4 * (this.height() + 2);
            Controls.Add(tb);
        }

        /// <summary>
        /// Removes and disposes every control, and also the image on each button.
        /// </summary>
        private void clearControls()
        {
            // The controls are copied out first because Controls.Clear empties the collection, and
            // they still need disposing after removal.
            Control[] removed = new Control[Controls.Count];
            Controls.CopyTo(removed, 0);
            foreach (Control ctrl in Controls)
            {
                // Hiding before removal keeps stale controls from being drawn while the collection
                // is emptied.
                ctrl.Hide();
            }
            Controls.Clear();
            foreach (Control ctrl in removed)
            {
                Button button = ctrl as Button;
                // The image is read before the button is disposed and released afterwards, since
                // addButton created it for this button alone.
                Image image = (button != null) ? button.Image : null;
                ctrl.Dispose();
                if (image != null)
                    image.Dispose();
            }
        }

        /// <summary>
        /// Tries the small name as a resource id, then the large name, and otherwise loads both
        /// names after decorating them for the customization section.
        /// </summary>
        private Bitmap getStandaloneOrCustomResourceDllBitmap(CustomizationSection custSection, string smallImageName, string largeImageName)
        {
            //Images can be set to standalone image also if quadator2007.dll is not sufficient.
            //In that case load the required standalone image.
            if (BitmapCache.isValidResourceId(smallImageName))
                return BitmapCache.GetImage(smallImageName, largeImageName, true);
            else if (BitmapCache.isValidResourceId(largeImageName))
                return BitmapCache.GetImage(smallImageName, largeImageName, false);
            else
            {
                string smallDecoratedImageName = MainForm.decoratedName(smallImageName, custSection);
                string largeDecoratedImageName = MainForm.decoratedName(largeImageName, custSection);
                return BitmapCache.GetImage(smallDecoratedImageName, largeDecoratedImageName, true);
            }
        }

        /// <summary>
        /// Works out a flyout's small and large image names. A flyout with its own icon uses its
        /// own names. Otherwise it takes them from the first item of the toolbar it references,
        /// looked up by alias in the flyout's menu group. If that first item is another flyout, the
        /// search recurses into it. Both outputs stay null when nothing suitable is found.
        /// </summary>
        private static void getToolbarImageForFlyout(ToolbarFlyout tbf, out string smallImage, out string largeImage)
        {
            smallImage = null;
            largeImage = null;

            if (tbf == null)
                return;

            if (tbf.UseOwnIcon == true)
            {
                smallImage = tbf.SmallImage;
                largeImage = tbf.LargeImage;
                return;
            }

            CustomizationSection custSection = MainForm.GetCUIFileFromGroup(tbf.MenuGroup);
            if (custSection != null)
            {
                // Find the toolbar that matches the target to get the Image
                Toolbar targetToolbar = custSection.MenuGroup.Toolbars.FindToolbarWithAlias(tbf.UnqualifiedAlias);
                if (targetToolbar != null && targetToolbar.ToolbarItems.Count > 0)
                {
                    ToolbarItemBase firstItem = targetToolbar.ToolbarItems[0] as ToolbarItemBase;
                    ToolbarButton firstButton = firstItem as ToolbarButton;
                    ToolbarFlyout toolbarFlyout = firstItem as ToolbarFlyout;
                    // A first item that is a separator has no macro, so it contributes no image.
                    if (firstButton != null && firstButton.IsSeparator == false)
                    {
                        smallImage = firstButton.MenuMacroReference.macro.SmallImage;
                        largeImage = firstButton.MenuMacroReference.macro.LargeImage;
                    }

                    // Following a nested flyout replaces whatever was found so far with that
                    // flyout's result.
                    if (toolbarFlyout != null)
                        getToolbarImageForFlyout(toolbarFlyout, out smallImage, out largeImage);
                }
            }
        }
    } // class ToolbarForm

    /// <summary>
    /// Separator shown as a Label that still identifies its toolbar item for selection and
    /// drag-and-drop.
    /// </summary>
    internal class DragDropToolbarButtonSeparator : Label, DragDropToolbarBase
    {
        private ToolbarItemBase mTbItem;

        #region DragDropToolbarBase Members
        public ToolbarItemBase ToolbarItem
        {
            get
            {
                return mTbItem;
            }
        }
        public Toolbar Toolbar
        {
            get
            {
                // The toolbar is read from the parent form, so this property only works while the
                // control sits on a ToolbarForm.
                ToolbarForm toolbarForm = this.Parent as ToolbarForm;
                return toolbarForm.Toolbar;
            }
        }
        #endregion

        public DragDropToolbarButtonSeparator(ToolbarItemBase tbItem)
        {
            mTbItem = tbItem;
        }    
    }

    /// <summary>
    /// Combo box that stands for a toolbar control item and takes part in the same drag-and-drop
    /// rules as the buttons.
    /// </summary>
    internal class DragDropToolBarComboBox : ComboBox, DragDropToolbarBase
    {
        private ToolbarItemBase mTbItem;
        /// <summary>
        /// Point where the left button went down; Point.Empty when no press is being tracked.
        /// OnMouseMove compares against it to decide when a drag starts.
        /// </summary>
        private Point mPreviousMousePoint = Point.Empty;

        #region DragDropToolbarBase Members
        public ToolbarItemBase ToolbarItem
        {
            get
            {
                return mTbItem;
            }
        }
        public Toolbar Toolbar
        {
            get
            {
                ToolbarForm toolbarForm = this.Parent as ToolbarForm;
                return toolbarForm.Toolbar;
            }
        }
        #endregion

        public DragDropToolBarComboBox(ToolbarItemBase tbItem)
        {
            this.mTbItem = tbItem;
        }

        protected override void OnDragEnter(DragEventArgs drgevent)
        {        
            // Accepts everything on entry; the real allowed effect is decided on each DragOver.
            drgevent.Effect = DragDropEffects.All;
            base.OnDragEnter(drgevent);
        }

        protected override void OnDragLeave(EventArgs e)
        {
            // Repaints the control to erase insertion markers drawn straight onto its surface.
            this.Refresh();
            base.OnDragLeave(e);
        }

        protected override void OnDragDrop(DragEventArgs drgevent)
        {
            base.OnDragDrop(drgevent);
            // The drop is handled by the shared helper, which uses this control's position to
            // choose the insertion point.
            DragDropHelper.OnDragDrop(this, drgevent);
        }

        protected override void OnDragOver(DragEventArgs e)
        {
            DragDropHelper.OnDragOver(this, e);
            base.OnDragOver(e);
        }

        protected override void OnMouseDown(MouseEventArgs mevent)
        {
            base.OnMouseDown(mevent);
            if (mevent.Button == MouseButtons.Left)
            {
                // The highlight border marks this control as the possible drag source, and the
                // press point is kept for drag detection.
                DragDropHelper.DrawSourceToolbarButtonBorder(this);
                this.mPreviousMousePoint = new Point(mevent.X, mevent.Y);
                this.Update();
            }
        }

        /// <summary>
        /// Mouse movement may start a drag through the helper, which runs before the base handling.
        /// </summary>
        protected override void OnMouseMove(MouseEventArgs mevent)
        {
            DragDropHelper.OnMouseMove(this, mevent, ref this.mPreviousMousePoint);
            //deliberately called after dnd to avoid excessive hightlighting
            base.OnMouseMove(mevent);
        }

        protected override void OnMouseUp(MouseEventArgs mevent)
        {
            // The press point is cleared first, so a later move without a new press does not start
            // a drag.
            this.mPreviousMousePoint = Point.Empty;
            base.OnMouseUp(mevent);

            if (mevent.Button == MouseButtons.Left)
            {
                ToolbarForm toolbarForm = this.Parent as ToolbarForm;
                // A left release selects this control and highlights its item in the owner's tree.
                toolbarForm.SelectButton(this, this.mTbItem, true);
            }
        }
    }

    /// <summary>
    /// Flat button that stands for a toolbar button or flyout and can be dragged, dropped on or
    /// selected.
    /// </summary>
    internal class DragDropToolBarButton : Button, DragDropToolbarBase
    {
        private ToolbarItemBase mTbItem;
        private Point mPreviousMousePoint = Point.Empty;

        #region DragDropToolbarBase Members
        public ToolbarItemBase ToolbarItem
        {
            get
            {
                return mTbItem;
            }
        }
        public Toolbar Toolbar
        {
            get
            {
                ToolbarForm toolbarForm = this.Parent as ToolbarForm;
                return toolbarForm.Toolbar;
            }
        }
        #endregion

        public DragDropToolBarButton(ToolbarItemBase tbItem)
        {
            this.mTbItem = tbItem;
        }

        protected override void OnDragEnter(DragEventArgs drgevent)
        {
            drgevent.Effect = DragDropEffects.All;
            base.OnDragEnter(drgevent);
        }

        protected override void OnDragLeave(EventArgs e)
        {
            base.OnDragLeave(e);
        }

        protected override void OnDragDrop(DragEventArgs drgevent)
        {
            base.OnDragDrop(drgevent);
            DragDropHelper.OnDragDrop(this, drgevent);
        }

        protected override void OnDragOver(DragEventArgs e)
        {
            DragDropHelper.OnDragOver(this, e);
            base.OnDragOver(e);
        }

        protected override void OnMouseDown(MouseEventArgs mevent)
        {
            base.OnMouseDown(mevent);
            if (mevent.Button == MouseButtons.Left)
            {
                DragDropHelper.DrawSourceToolbarButtonBorder(this);
                this.mPreviousMousePoint = new Point(mevent.X, mevent.Y);
            }
            // Repaints at once so the highlight border shows before any drag begins.
            this.Update();
        }

        protected override void OnMouseMove(MouseEventArgs mevent)
        {
            base.OnMouseMove(mevent);
            // Unlike the combo box, the base handler runs first here and drag detection second.
            DragDropHelper.OnMouseMove(this, mevent, ref this.mPreviousMousePoint);
        }

        protected override void OnMouseUp(MouseEventArgs mevent)
        {
            this.mPreviousMousePoint = Point.Empty;
            base.OnMouseUp(mevent);

            if (mevent.Button == MouseButtons.Left)
            {
                ToolbarForm toolbarForm = this.Parent as ToolbarForm;
                toolbarForm.SelectButton(this, this.mTbItem, true);
            }
        }
    }

    /// <summary>
    /// Static drag-and-drop logic shared by all toolbar controls. The fields describe the single
    /// drag in progress, so only one drag is tracked at a time.
    /// </summary>
    internal class DragDropHelper
    {
        /*Added to set custom cusor for toolbar customization.
         * The cursor file is converted to byte array and stored in a resource.
         */
        [System.Runtime.InteropServices.DllImport("user32.dll")]
        static extern IntPtr LoadCursorFromFile(string lpFileName);

        /// <summary>
        /// Control being dragged from the toolbar window during an internal drag; null means the
        /// drag came from elsewhere, such as the command list or the tree.
        /// </summary>
        public static Control SourceDragButton = null;
        /// <summary>
        /// Set while the current target refuses the drop, so QueryContinueDrag keeps putting back
        /// the trash cursor.
        /// </summary>
        private static bool hammerTheDarnCursor = false;
        /// <summary>
        /// Cleared when a drag starts and set if Escape is pressed, so a cancelled drag outside the
        /// window does not delete the item.
        /// </summary>
        private static bool ESCKeyPressed = false;    

        public static void DrawSourceToolbarButtonBorder()
        {
            DrawSourceToolbarButtonBorder(SourceDragButton);
        }

        /// <summary>
        /// Draws a 4-pixel highlight rectangle straight on the control's surface; it lasts only
        /// until the control is next repainted.
        /// </summary>
        public static void DrawSourceToolbarButtonBorder(Control c)
        {
            if (c != null)
            {
                using (Graphics g = c.CreateGraphics())
                {
                    Rectangle rect = new Rectangle(Point.Empty, c.Size);
                    using (Pen pen = new Pen(SystemColors.Highlight, 4.0F))
                        g.DrawRectangle(pen, rect);
                }
            }
        }

        /// <summary>
        /// Shows where a drop will land. On the left half of c it marks c's left edge and the
        /// previous control's right edge; on the right half it marks c's right edge and the next
        /// control's left edge. Neighbours that are the drag source get no marker. Then every other
        /// control is refreshed to erase old markers. Example: a 21-wide button with the mouse at X
        /// 8 has 8 &lt; 10, so this is the left case.
        /// </summary>
        public static void DrawInsertionMarker(Control c, Point mousePt)
        {
            ToolbarForm TBF = c.Parent as ToolbarForm;
            if (TBF == null)
            {
                return;
            }

            // The control must belong to this form's collection; its index gives the neighbours in
            // layout order.
            int idx = TBF.Controls.IndexOf(c);
            if (idx == -1)
            {
                return;
            }

            List<Control> AvoidCtrls = new List<Control>();
            AvoidCtrls.Add(SourceDragButton);
            AvoidCtrls.Add(c);

            Control neighbor = null;
            Control neighbor2 = null;

            if (idx != 0)
            {
                neighbor = TBF.Controls[idx - 1];
                if (SourceDragButton == neighbor)
                {
                    neighbor = null;
                }
            }

            if (idx != TBF.Controls.Count - 1)
            {
                neighbor2 = TBF.Controls[idx + 1];
                if (SourceDragButton == neighbor2)
                {
                    neighbor2 = null;
                }
            }
            // Refreshing c erases its old marker before the new one is drawn, and the source
            // border is redrawn because the refresh may have cleared it.
            c.Refresh();

            //Draw around selected button to denote that the button will be moved
            DragDropHelper.DrawSourceToolbarButtonBorder();

            if (mousePt.X < ((c.Size.Width / 2)))
            {
                DragDropHelper.DrawInsertionMarker(c, true);
                if (neighbor != null)
                {
                    DragDropHelper.DrawInsertionMarker(neighbor, false);
                    AvoidCtrls.Add(neighbor);
                }
            }
            else
            {
                DragDropHelper.DrawInsertionMarker(c, false);
                if (neighbor2 != null)
                {
                    DragDropHelper.DrawInsertionMarker(neighbor2, true);
                    AvoidCtrls.Add(neighbor2);
                }
            }

            // Controls that just received a marker, and the source, are skipped so their drawings
            // stay visible.
            foreach (Control ctrl in TBF.Controls)
            {
                if (!AvoidCtrls.Contains(ctrl))
                {
                    ctrl.Refresh();
                }
            }
        }

        /// <summary>
        /// Draws a 2-pixel vertical line along the control's left (x=0) or right (x=width) edge,
        /// with a small filled triangle at the top and bottom pointing inward.
        /// </summary>
        private static void DrawInsertionMarker(Control c, bool left)
        {
            Point[] pts;
            if (left)
            {
                using (Graphics g = c.CreateGraphics())
                using (SolidBrush brush = new SolidBrush(SystemColors.Highlight))
                using (Pen pen = new Pen(SystemColors.Highlight, 2))
                {
                    pts = new Point[] { new Point(0, -1), new Point(4, -1), new Point(0, 3), new Point(0, -1) };
                    g.FillPolygon(brush, pts);
                    g.DrawLine(pen, 0, 0, 0, c.Size.Height);
                    int h = c.Size.Height;
                    pts = new Point[] { new Point(0, h), new Point(4, h), new Point(0, h - 4), new Point(0, h) };
                    g.FillPolygon(brush, pts);
                }
            }
            else
            {
                Graphics g = c.CreateGraphics();
                try
                {
                    using (SolidBrush brush = new SolidBrush(SystemColors.Highlight))
                    using (Pen pen = new Pen(SystemColors.Highlight, 2))
                    {
                        int w = c.Size.Width;
                        int h = c.Size.Height;
                        pts = new Point[] { new Point(w, -1), new Point(w - 4, -1), new Point(w, 3), new Point(w, -1) };
                        g.FillPolygon(brush, pts);
                        g.DrawLine(pen, w, 0, w, c.Size.Height);
                        pts = new Point[] { new Point(w, h), new Point(w - 4, h), new Point(w, h - 4), new Point(w, h) };
                        g.FillPolygon(brush, pts);
                    }
                }
                finally
                {
                    if (g != null)
                        g.Dispose();
                }
            }
        }

        public static void OnDragOver(Control c, DragEventArgs e)
        {
            // Starts from None, so any drag that matches none of the cases below is refused.
            e.Effect = DragDropEffects.None;

            //Required to move buttons in dnd 
            if (SourceDragButton != null)
            {
                // An internal move is allowed, but a command list in the data overrides this
                // choice below.
                e.Effect = DragDropEffects.Move;
            }

            //dnd of commands from the available commands
            object commandList = e.Data.GetData(typeof(CommandList));
            // The whole command list is refused if any one entry is a dashboard or ribbon control.
            if (commandList != null)
            {
                foreach (CommandListEntry entry in commandList as CommandList)
                {
                    if (entry.IsDashboardControl || entry.IsRibbonControl)
                    {
                        e.Effect = DragDropEffects.None;
                        return;
                    }
                }
                e.Effect = DragDropEffects.Copy;
            }
            else
            {
                //Dnd of macro, macrogroup to toolbar is allowed
                object treeNodes = e.Data.GetData(typeof(MultiSelectTreeview.DragDropNodes));
                if (treeNodes != null)
                {
                    Type[] validTypes = { typeof(CUIToolbarItemNode), //Command/macro node
                                          typeof(CUIToolbarItemSeparatorNode), //Separator node
                                          typeof(CUIToolbarControlNode), //Control node
                                          typeof(CUIToolbarNode), //Toolbar node
                                          typeof(CUIToolbarFlyoutNode) //Flyout node
                                        };
                    MultiSelectTreeview.DragDropNodes dragDropNodes = (MultiSelectTreeview.DragDropNodes)treeNodes;
                    // The node type must match one of the listed types exactly, because GetType is
                    // compared, so subclasses of these node types are not accepted.
                    if (validTypes != null && Array.IndexOf(validTypes, dragDropNodes.PointOfDrag.GetType()) >= 0)
                    {
                        e.Effect = DragDropEffects.Copy;
                    }
                }
            }

            if (e.Effect != DragDropEffects.None)
            {
                // No marker is drawn while hovering over the dragged control itself.
                if (c == SourceDragButton)
                {
                    return;
                }

                Point point = c.PointToClient(new Point(e.X, e.Y));
                DragDropHelper.DrawInsertionMarker(c, point);
            }
        }

        /// <summary>
        /// Starts a drag once the left button is held and the mouse leaves the 2x2 box at the press
        /// point. Example: a press at (5,5) covers x and y 5 to 6, so a move to (7,5) starts the
        /// drag. The call blocks inside DoDragDrop until the drop ends.
        /// </summary>
        public static void OnMouseMove(Control c, MouseEventArgs mevent, ref Point lastMousePoint)
        {
            Point mousePoint = new Point(mevent.X, mevent.Y);
            Rectangle targetRect = new Rectangle(lastMousePoint, new Size(2, 2));

            if ((mevent.Button & MouseButtons.Left) == MouseButtons.Left)
            {
                DragDropHelper.DrawSourceToolbarButtonBorder(c);
                if (!targetRect.Contains(mousePoint))
                {
                    ToolbarForm TBF = c.Parent as ToolbarForm;
                    SourceDragButton = c;
                    DragDropHelper.DrawSourceToolbarButtonBorder();
                    // The data object is empty; targets recognise an internal move through
                    // SourceDragButton instead.
                    DataObject dragData = new DataObject();
                    ESCKeyPressed = false;
                    // Both cursor handlers are attached only for the duration of DoDragDrop and
                    // removed right after it returns.
                    c.QueryContinueDrag += new QueryContinueDragEventHandler(QueryContinueDrag);//Required to change the cursor during dnd
                    c.GiveFeedback += new GiveFeedbackEventHandler(c_GiveFeedback);//Required to change the cursor during dnd
                    DragDropEffects effect = c.DoDragDrop(dragData, DragDropEffects.Move);
                    c.GiveFeedback -= new GiveFeedbackEventHandler(c_GiveFeedback);//Required to change the cursor during dnd
                    c.QueryContinueDrag -= new QueryContinueDragEventHandler(QueryContinueDrag);//Required to change the cursor during dnd
                    // A refused drop with the mouse outside the form's screen bounds, and without
                    // Escape, removes the dragged item from the toolbar and rebuilds the window,
                    // restoring the earlier selection.
                    if (effect == DragDropEffects.None)
                    {
                        targetRect = new Rectangle(TBF.Location, TBF.Size);
                        if (!targetRect.Contains(Control.MousePosition))
                        {
                            if(!ESCKeyPressed)
                            {
                                ToolbarItemBase item = TBF.Selected;
                                Toolbar toolbar = TBF.Toolbar;
                                DragDropToolbarBase ddButton = c as DragDropToolbarBase;
                                toolbar.ToolbarItems.Remove(ddButton.ToolbarItem);
                                TBF.UpdatePreview(item);
                            }
                        }
                    }
                    // Resets the press point so the next move needs a new press, then ends the
                    // drag state.
                    lastMousePoint = Point.Empty;
                    SourceDragButton.Refresh();
                    SourceDragButton = null;
                }
            }
        }

        /// <summary>
        /// Cursor shown while the drag would remove the item; created once on first use and then
        /// reused.
        /// </summary>
        private static System.Windows.Forms.Cursor m_trash = null;

        private static Cursor GetTrashCursor()
        {
            if (m_trash == null)
            {
                // The cursor bytes are written to a temporary file because LoadCursorFromFile only
                // accepts a path; the file is deleted in finally whether or not loading succeeded.
                var path = System.IO.Path.GetTempFileName();
                try
                {
                    System.IO.File.WriteAllBytes(path, (byte[])Autodesk.AutoCAD.Customization.GlobalResources.GetObject("cui_remove_command"));
                    m_trash = new Cursor(LoadCursorFromFile(path));
                }
                finally
                {
                    System.IO.File.Delete(path);
                }
            }
            return m_trash;
        }

        private static void c_GiveFeedback(object sender, System.Windows.Forms.GiveFeedbackEventArgs e)
        {
            // While no target accepts the drop, the default cursors are replaced by the trash
            // cursor to show that releasing will remove the item.
            if (e.Effect == System.Windows.Forms.DragDropEffects.None)
            {
                //Use our own cursor
                e.UseDefaultCursors = false;
                Cursor.Current = GetTrashCursor();
                hammerTheDarnCursor = true;
            }
            else
                hammerTheDarnCursor = false;
        }

        private static void QueryContinueDrag(object sender, System.Windows.Forms.QueryContinueDragEventArgs e)
        {
            // Records Escape so OnMouseMove can tell a cancel apart from a drop outside the
            // window.
            if (e.EscapePressed == true)
            {
                ESCKeyPressed = true;
            }

            // Reapplies the trash cursor on each query, since the cursor may otherwise revert
            // during the drag.
            if (hammerTheDarnCursor == true)
            {
                System.Windows.Forms.Cursor.Current = GetTrashCursor();
            }
        }

        //Dnd to Preview Dialog. This is obtained for macro, control from available commands and toolbar buttons dnd to preview dialog.
        public static void OnDragDrop(Control c, DragEventArgs drgevent)
        {
            // Works out the insertion point: the left half of c inserts before c's item, and the
            // right half inserts before the next item. Dropping on the right half of the last
            // control leaves the destination null; with 5 controls, idx 4 becomes 5, which is not
            // < 5.
            ToolbarForm TBF = c.Parent as ToolbarForm;
            Toolbar toolbar = TBF.Toolbar;

            ToolbarItemBase destToolbarItemBase;
            destToolbarItemBase = null;

            Point p = c.PointToClient(new Point(drgevent.X, drgevent.Y));
            bool fLeft = p.X < (c.Size.Width / 2);

            int idx = TBF.Controls.IndexOf(c);
            // Controls and items are mapped by index, so the drop is ignored when their counts
            // differ.
            if (TBF.Controls.Count != toolbar.ToolbarItems.Count)
                return;
            ToolbarItemBase selected = TBF.Selected;

            if (fLeft)
            {
                destToolbarItemBase = toolbar.ToolbarItems[idx];
            }
            else
            {
                idx = idx + 1;
                if (idx < TBF.Controls.Count)
                {
                    destToolbarItemBase = toolbar.ToolbarItems[idx];
                }
            }

            // Internal move: dropping on the source itself only restores the selection; otherwise
            // the single dragged item is moved before the destination and the window is rebuilt.
            if (SourceDragButton != null)
            {
                if (SourceDragButton == c)
                {
                    TBF.SelectButton(selected, false);
                    return;
                }

                ArrayList moveList = new ArrayList();
                moveList.Add(((DragDropToolbarBase)SourceDragButton).ToolbarItem);
                toolbar.CustomizationSection.MoveItems(toolbar.ToolbarItems, toolbar.ToolbarItems, destToolbarItemBase, moveList);
                TBF.UpdatePreview(selected);
            }
            else
            {
                //Commands from available commands
                CommandList commandList = (CommandList)drgevent.Data.GetData(typeof(CommandList));
                bool fUpdated = false;
                if (commandList != null)
                {
                    foreach (CommandListEntry entry in commandList)
                    {
                        // Control entries name their ControlType through Uid; Enum.Parse is
                        // case-sensitive here and throws on a name it does not know.
                        if (entry.Source == CommandList.kControl)
                        {
                            ControlType controlType = (ControlType)Enum.Parse(typeof(ControlType), entry.Uid, false);
                            // The index is looked up again for each entry, because each insert
                            // shifts the items after it.
                            idx = toolbar.ToolbarItems.IndexOf(destToolbarItemBase);
                            new ToolbarControl(controlType, toolbar, idx);
                        }
                        else
                        {
                            // Other entries are inserted as buttons that use a clone of their
                            // macro in this toolbar's customization section.
                            MenuMacro macro = toolbar.CustomizationSection.CloneMenuMacro(entry.MenuMacro, false);
                            if (macro == null)
                            {
                                // One failed clone stops the rest of the drop.
                                if (fUpdated)
                                    TBF.UpdatePreview(selected);
                                return;
                            }

                            idx = toolbar.ToolbarItems.IndexOf(destToolbarItemBase);
                            new ToolbarButton(macro.ElementID, null, toolbar, idx);
                        }
                        fUpdated = true;
                    }
                }

                //macro, macro group from custom tree
                MultiSelectTreeview.DragDropNodes dragDropNodes = (MultiSelectTreeview.DragDropNodes)drgevent.Data.GetData(typeof(MultiSelectTreeview.DragDropNodes));

                if (dragDropNodes != null)
                {
                    // Each tree node's Tag decides the action: a toolbar item is cloned in before
                    // the destination, and a toolbar becomes a flyout that refers to it by name,
                    // group and its first alias.
                    foreach (CUITreeNode cuiTreeNode in dragDropNodes.TreeNodes)
                    {
                        ToolbarItemBase sourceToolbarItem = cuiTreeNode.Tag as ToolbarItemBase;
                        Toolbar flyoutToolbar = cuiTreeNode.Tag as Toolbar;

                        //Handle macros and group macros
                        if (sourceToolbarItem != null)
                        {
                            toolbar.ToolbarItems.Clone(sourceToolbarItem, destToolbarItemBase);
                        }

                        //Handle flyouts.
                        if (flyoutToolbar != null)
                        {
                            idx = toolbar.ToolbarItems.IndexOf(destToolbarItemBase);

                            //Flyout source toolbar and destination toolbar are in same cui, don't clone, create reference.
                            new ToolbarFlyout(flyoutToolbar.Name, 
                                flyoutToolbar.Description, 
                                flyoutToolbar.CustomizationSection.MenuGroupName,
                                flyoutToolbar.Aliases[0],
                                toolbar,
                                idx);
                        }

                        // Set for every dragged node, so the window is rebuilt even when a node's
                        // Tag matched neither case.
                        fUpdated = true;
                    }
                }

                // Only update the UI is we added something
                if (fUpdated)
                {
                    // Rebuilding disposes the old controls, so this runs once after all inserts
                    // and not once per inserted item.
                    TBF.UpdatePreview(selected);
                }
            }
        }
    }
} // namespace Autodesk.AutoCAD.Customization
