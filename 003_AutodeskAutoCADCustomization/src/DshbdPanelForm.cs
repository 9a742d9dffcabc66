/*
 * Shows a live preview of one dashboard panel as a borderless window laid over the client area of
 * a preview control. PreviewInit rebuilds the child controls from the panel's upper and lower tool
 * panels, in order. resizeWorker then lays those children out into rows and records each row in
 * m_rowsArray. It also sizes and centers the window inside the preview and places the decorative
 * controls. SetVerticalScrollBarProperties may run the layout once more when the scroll bar
 * appears or disappears. The drag-over and drop handlers hit-test m_rowsArray to find a target
 * control, and the window stays pinned at m_location, following the owner by offset when the owner
 * moves.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Text;
using System.Resources;

using System.ComponentModel;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
	internal class DshbdPanelForm : Form
	{
		/// <summary>
		/// Pixel layout metrics for resizeWorker: the usable row width is the preview width minus
		/// kLeftBlankWidth, two kFormMargin and kRightEdge, and minus kVertScrollBarWidth as well
		/// while the scroll bar is shown.
		/// </summary>
		const int kRightEdge = 15;
		const int kVertScrollBarWidth = 16;
		const int kLeftBlankWidth = 50;
		const int kFormMargin = 10;
		const int kTopSpacing = 10;
		const int kRowSpacing = 5;
		/// <summary>
		/// addButton makes every button a square of this size; it is also the row height used when
		/// a row has no measurable items.
		/// </summary>
		const int kButtonSize = 21;
		const int kSeparatorWidth = 2;
		/// <summary>
		/// Width each DragDropDshbdControl gets when its row is too narrow to stretch, and that
		/// control's share of a row's minimum width.
		/// </summary>
		const int kControlMinWidth = 42;
		const int kControlSpacing = 0;
		/// <summary>
		/// Width of row-break and end-break markers; every row's minimum width includes one of
		/// them.
		/// </summary>
		const int kRowBreakWidth = 2;

		const int WM_NCLBUTTONDOWN = 0xA1;

		/// <summary>
		/// Screen position the window is pinned to; any LocationChanged not made through
		/// setLocation moves the window back here.
		/// </summary>
		private Point m_location;
		/// <summary>
		/// Owner position seen at the last owner move, used to work out how far the owner shifted.
		/// </summary>
		private Point m_oldOwnerLocation;
		/// <summary>
		/// Preview client rectangle in screen coordinates, shrunk by 2 pixels per side; the window
		/// is sized to fit inside it and centered.
		/// </summary>
		private Rectangle m_rect;
		private System.ComponentModel.Container components = null;
		private Panel m_panel;
		private ToolbarItemBase m_selected;
		private DshbdPanelPreview m_panelPreview;
		private System.Windows.Forms.PictureBox m_panelIcon;
		private System.Windows.Forms.PictureBox m_leftColorBar;
		private System.Windows.Forms.Label m_toolpanelSeparation;
		private System.Windows.Forms.VScrollBar m_vScrollBar;
		/// <summary>
		/// True while the scroll bar is shown; it narrows the row width, so changing it needs
		/// another layout pass.
		/// </summary>
		private bool m_bShowScrollBar;
		private System.Windows.Forms.Panel m_topBorder;
		private System.Windows.Forms.Panel m_bottomBorder;
		private System.Windows.Forms.Panel m_leftBorder;
		private System.Windows.Forms.Panel m_rightBorder;
		internal InsertionMarker m_insetionMarker;
		/// <summary>
		/// Y of the first row: kTopSpacing when not scrolled, the negated scroll value otherwise.
		/// resizeWorker stacks rows downward from here.
		/// </summary>
		private int m_rowTop = kTopSpacing;
		/// <summary>
		/// One ToolPanelRow per laid-out row, rebuilt on every resizeWorker pass and read by the
		/// drag hit test and FindRowByControl.
		/// </summary>
		private ArrayList m_rowsArray = new ArrayList();
		/// <summary>
		/// Maps a ControlType to the image parts used to draw it; addControl adds nothing for a
		/// type missing from this table.
		/// </summary>
		private Hashtable m_acceptControlTypeHT = new Hashtable(37);

		public DshbdPanelForm(Form owner, DshbdPanelPreview preview)
		{
			InitializeComponent();
			// Scrolling is done by hand through m_vScrollBar and m_rowTop, so the form's own
			// scrolling stays off.
			this.VScroll = false;
			this.HScroll = false;
			this.AutoScroll = false;

			// Owner must be set before its location is stored and its LocationChanged is hooked,
			// because owner moves are followed by offset.
			Owner = owner;
			m_panelPreview = preview;

			this.LocationChanged += new EventHandler(DshbdPanelForm_LocationChanged);

			m_oldOwnerLocation = Owner.Location;
			Owner.LocationChanged += new EventHandler(DshbdPanelPreview_LocationChanged);
			InitAcceptControlTypeHashtable();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(DshbdPanelForm));
			this.m_vScrollBar = new System.Windows.Forms.VScrollBar();
			this.m_panelIcon = new System.Windows.Forms.PictureBox();
			this.m_leftColorBar = new System.Windows.Forms.PictureBox();
			this.m_toolpanelSeparation = new System.Windows.Forms.Label();
			this.m_insetionMarker = new InsertionMarker();
			this.m_topBorder = new System.Windows.Forms.Panel();
			this.m_bottomBorder = new System.Windows.Forms.Panel();
			this.m_leftBorder = new System.Windows.Forms.Panel();
			this.m_rightBorder = new System.Windows.Forms.Panel();
			((System.ComponentModel.ISupportInitialize)(this.m_panelIcon)).BeginInit();
			this.SuspendLayout();
			// 
			// m_vScrollBar
			// 
			this.m_vScrollBar.Dock = System.Windows.Forms.DockStyle.Right;
			this.m_vScrollBar.Location = new System.Drawing.Point(160, 0);
			this.m_vScrollBar.Name = "m_vScrollBar";
			this.m_vScrollBar.Size = new System.Drawing.Size(16, 80);
			this.m_vScrollBar.TabIndex = 1;
			this.m_vScrollBar.Visible = false;
			this.m_vScrollBar.Scroll += new System.Windows.Forms.ScrollEventHandler(this.vScrollBar_Scroll);
			// 
			// m_panelIcon
			// 
			this.m_panelIcon.Location = new System.Drawing.Point(0, 0);
			this.m_panelIcon.Name = "m_panelIcon";
			this.m_panelIcon.Size = new System.Drawing.Size(100, 50);
			this.m_panelIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			this.m_panelIcon.TabIndex = 0;
			this.m_panelIcon.TabStop = false;
			// 
			// m_leftColorBar
			// 
			this.m_leftColorBar.Image = ((System.Drawing.Image)(resources.GetObject("LeftColorBar")));
			this.m_leftColorBar.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
			this.m_leftColorBar.Location = new System.Drawing.Point(0, 0);
			this.m_leftColorBar.Name = "m_leftColorBar";
			this.m_leftColorBar.Size = new System.Drawing.Size(100, 23);
			this.m_leftColorBar.TabIndex = 0;
			// 
			// m_toolpanelSeparation
			// 
			this.m_toolpanelSeparation.BackColor = System.Drawing.Color.FromArgb(168, 167, 177);
			this.m_toolpanelSeparation.Location = new System.Drawing.Point(0, 0);
			this.m_toolpanelSeparation.Name = "m_toolpanelSeparation";
			this.m_toolpanelSeparation.Size = new System.Drawing.Size(100, 23);
			this.m_toolpanelSeparation.TabIndex = 0;
			// 
			// m_insetionMarker
			// 
			this.m_insetionMarker.Location = new System.Drawing.Point(0, 0);
			this.m_insetionMarker.Name = "m_insetionMarker";
			this.m_insetionMarker.Size = new System.Drawing.Size(4, 23);
			this.m_insetionMarker.TabIndex = 0;
			// 
			// m_topBorder
			// 
			this.m_topBorder.BackColor = System.Drawing.Color.FromArgb(181, 180, 189);
			this.m_topBorder.Dock = System.Windows.Forms.DockStyle.Top;
			this.m_topBorder.Location = new System.Drawing.Point(0, 0);
			this.m_topBorder.Name = "m_topBorder";
			this.m_topBorder.Size = new System.Drawing.Size(292, 1);
			this.m_topBorder.TabIndex = 0;
			// 
			// m_bottomBorder
			// 
			this.m_bottomBorder.BackColor = System.Drawing.Color.FromArgb(181, 180, 189);
			this.m_bottomBorder.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.m_bottomBorder.Location = new System.Drawing.Point(0, 36);
			this.m_bottomBorder.Name = "m_bottomBorder";
			this.m_bottomBorder.Size = new System.Drawing.Size(292, 1);
			this.m_bottomBorder.TabIndex = 1;
			// 
			// m_leftBorder
			// 
			this.m_leftBorder.BackColor = System.Drawing.Color.FromArgb(181, 180, 189);
			this.m_leftBorder.Dock = System.Windows.Forms.DockStyle.Left;
			this.m_leftBorder.Location = new System.Drawing.Point(0, 1);
			this.m_leftBorder.Name = "m_leftBorder";
			this.m_leftBorder.Size = new System.Drawing.Size(1, 35);
			this.m_leftBorder.TabIndex = 1;
			// 
			// m_rightBorder
			// 
			this.m_rightBorder.BackColor = System.Drawing.Color.FromArgb(181, 180, 189);
			this.m_rightBorder.Dock = System.Windows.Forms.DockStyle.Right;
			this.m_rightBorder.Location = new System.Drawing.Point(291, 0);
			this.m_rightBorder.Name = "m_rightBorder";
			this.m_rightBorder.Size = new System.Drawing.Size(1, 37);
			this.m_rightBorder.TabIndex = 0;
			// 
			// DshbdPanelForm
			// 
			this.AllowDrop = true;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.BackColor = System.Drawing.Color.FromArgb(237, 236, 234);
			this.ClientSize = new System.Drawing.Size(292, 37);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "DshbdPanelForm";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
			this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
			((System.ComponentModel.ISupportInitialize)(this.m_panelIcon)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		private void vScrollBar_Scroll(object sender, ScrollEventArgs e)
		{
			// No relayout when the thumb did not actually move.
			if(e.NewValue==e.OldValue)
				return;
				
			// Scrolling moves the rows, not the window: value 0 restores the kTopSpacing gap, and
			// any other value v starts the first row at -v (30 puts it at y = -30).
			if( e.NewValue == 0 )
				m_rowTop = kTopSpacing;
			else
				m_rowTop = (-e.NewValue);

			resize();
		}

		protected override void WndProc(ref Message m ) 
		{
			// Non-client left-button presses never reach the base handler; every other message is
			// processed normally.
			if(m.Msg == WM_NCLBUTTONDOWN)
				return;
			//action: toolbar drag in tree view failed
			base.WndProc (ref m);
		}

		protected override void OnMouseDown(MouseEventArgs mevent)
		{
			this.Refresh();
			base.OnMouseDown(mevent);
		}

		// Work around win form location change unexpected
		private void setLocation(Point p)
		{
			// The handler is detached around the assignment so DshbdPanelForm_LocationChanged does
			// not undo it, and m_location becomes the new anchor.
			this.LocationChanged -= new EventHandler(DshbdPanelForm_LocationChanged);
			m_location = Location = p;
			this.LocationChanged += new EventHandler(DshbdPanelForm_LocationChanged);
		}

		private void DshbdPanelForm_LocationChanged(object sender, System.EventArgs e)
		{
			// Any move made outside setLocation snaps the window back to its recorded anchor.
			setLocation(m_location);
		}
		private void DshbdPanelPreview_LocationChanged(object sender, EventArgs e)
		{
			int deltaX, deltaY;

			// The window moves by the owner's offset: owner from (100,100) to (130,90) moves a
			// window at (200,250) to (230,240).
			Point newOwnerLocation = Owner.Location;
			deltaX = newOwnerLocation.X - m_oldOwnerLocation.X;
			deltaY= Owner.Location.Y - m_oldOwnerLocation.Y;
			m_oldOwnerLocation = Owner.Location;

			Point formLocation = m_location;
			formLocation.Offset(deltaX, deltaY);
			setLocation(formLocation);
		}

		internal ToolbarItemBase Selected
		{
			// Set by SelectButton when a matching control is found and cleared by PreviewInit.
			get { return m_selected; }
		}

		private void InitAcceptControlTypeHashtable()
		{
			// Every image comes from this form's own resources; each entry holds left, middle and
			// right parts, and a null part is left out of the drawing.
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(DshbdPanelForm));
			// This one combo image set, which has no left part, is shared by all the combo-style
			// types below.
			DshbdCtrlImageParts ctrlImageCmbo = new DshbdCtrlImageParts(null, ((System.Drawing.Image)(resources.GetObject("Combobox_Mid"))), ((System.Drawing.Image)(resources.GetObject("Combobox_Right"))));
			m_acceptControlTypeHT.Add(ControlType.c3DNavViewCombo, new DshbdCtrlImageParts(((System.Drawing.Image)(resources.GetObject("_3DNavViewComboCtrl_Left"))), ((System.Drawing.Image)(resources.GetObject("Combobox_Mid"))), ((System.Drawing.Image)(resources.GetObject("Combobox_Right")))));
			m_acceptControlTypeHT.Add(ControlType.c3DNavZoomSlider, new DshbdCtrlImageParts(((System.Drawing.Image)(resources.GetObject("_3DNavZoomSliderControl_Left"))), ((System.Drawing.Image)(resources.GetObject("_3DNavZoomSliderControl_Mid"))), null));
			m_acceptControlTypeHT.Add(ControlType.c3DNavStepSizeSlider, new DshbdCtrlImageParts(((System.Drawing.Image)(resources.GetObject("_3DNavStepSizeSliderControl_Left"))), ((System.Drawing.Image)(resources.GetObject("SliderAndEditbox"))), null));
			m_acceptControlTypeHT.Add(ControlType.c3DNavStepsPerSecSlider, new DshbdCtrlImageParts(((System.Drawing.Image)(resources.GetObject("_3DNavStepsPerSecSliderControl_Left"))), ((System.Drawing.Image)(resources.GetObject("SliderAndEditbox"))), null));
			m_acceptControlTypeHT.Add(ControlType.c3DNavPointTriplet1, new DshbdCtrlImageParts(((System.Drawing.Image)(resources.GetObject("_3DNavPointTriplet1_Left"))), ((System.Drawing.Image)(resources.GetObject("ThreeEditbox"))), null));
			m_acceptControlTypeHT.Add(ControlType.c3DNavPointTriplet2, new DshbdCtrlImageParts(((System.Drawing.Image)(resources.GetObject("_3DNavPointTriplet2_Left"))), ((System.Drawing.Image)(resources.GetObject("ThreeEditbox"))), null));
			m_acceptControlTypeHT.Add(ControlType.cLightSlider1, new DshbdCtrlImageParts(((System.Drawing.Image)(resources.GetObject("LightSliderControl1_Left"))), ((System.Drawing.Image)(resources.GetObject("SliderAndEditbox"))), null));
			m_acceptControlTypeHT.Add(ControlType.cLightSlider2, new DshbdCtrlImageParts(((System.Drawing.Image)(resources.GetObject("LightSliderControl2_Left"))), ((System.Drawing.Image)(resources.GetObject("SliderAndEditbox"))), null));
			m_acceptControlTypeHT.Add(ControlType.cLightSlider3, new DshbdCtrlImageParts(((System.Drawing.Image)(resources.GetObject("LightSliderControl3_Left"))), ((System.Drawing.Image)(resources.GetObject("SliderAndEditbox"))), null));
			m_acceptControlTypeHT.Add(ControlType.cLightSlider4, new DshbdCtrlImageParts(((System.Drawing.Image)(resources.GetObject("LightSliderControl4_Left"))), ((System.Drawing.Image)(resources.GetObject("SliderAndEditbox"))), null));
			m_acceptControlTypeHT.Add(ControlType.cLightSlider5, new DshbdCtrlImageParts(((System.Drawing.Image)(resources.GetObject("LightSliderControl5_Left"))), ((System.Drawing.Image)(resources.GetObject("SliderAndEditbox"))), null));
			m_acceptControlTypeHT.Add(ControlType.cLightCombo1, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cLightCombo2, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cRenderProgress, new DshbdCtrlImageParts(((System.Drawing.Image)(resources.GetObject("RenderProgressControl_Left"))), ((System.Drawing.Image)(resources.GetObject("RenderProgressControl_Mid"))), null));
			m_acceptControlTypeHT.Add(ControlType.cRenderImageQuality, new DshbdCtrlImageParts(((System.Drawing.Image)(resources.GetObject("RenderImageQualityControl_Left"))), ((System.Drawing.Image)(resources.GetObject("NormalSlider"))), null));
			m_acceptControlTypeHT.Add(ControlType.cRenderOutputFile, new DshbdCtrlImageParts(((System.Drawing.Image)(resources.GetObject("RenderOutputFileControl_Left"))), ((System.Drawing.Image)(resources.GetObject("RenderOutputFileControl_Mid"))), ((System.Drawing.Image)(resources.GetObject("RenderOutputFileControl_Right")))));
			m_acceptControlTypeHT.Add(ControlType.cRenderCombo1, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cRenderCombo2, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cRenderCombo3, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cVSEdgeOverhang, new DshbdCtrlImageParts(((System.Drawing.Image)(resources.GetObject("VSEdgeOverhangSliderControl_Left"))), ((System.Drawing.Image)(resources.GetObject("NormalSlider"))), null));
			m_acceptControlTypeHT.Add(ControlType.cVSJitterEdges, new DshbdCtrlImageParts(((System.Drawing.Image)(resources.GetObject("VSJitterEdgeSliderControl_Left"))), ((System.Drawing.Image)(resources.GetObject("NormalSlider"))), null));
			m_acceptControlTypeHT.Add(ControlType.cVSFaceColorMode, new DshbdCtrlImageParts(null, ((System.Drawing.Image)(resources.GetObject("NormalSlider"))), null));
			m_acceptControlTypeHT.Add(ControlType.cVSShadowType, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cVSEdgeMode, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cVSBackgroundType, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cLayerTransparencySlider, new DshbdCtrlImageParts(((System.Drawing.Image)(resources.GetObject("LayerLockTransparencySlider_Left"))), ((System.Drawing.Image)(resources.GetObject("SliderAndEditbox"))), null));
			m_acceptControlTypeHT.Add(ControlType.cLWCombo, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cPlotStyleCombo, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cPlotStyleCombo1, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cLayerCombo, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cTextStyleCombo, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cTableStyleCombo, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cDimStyleCombo, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cMultileaderStyleCombo, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cLinetypeCombo, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cLayerCurrentCombo, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cNamedViewCombo, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cUCSCombo, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cUndoSkinnyButton, new DshbdCtrlImageParts(null, null, ((System.Drawing.Image)(resources.GetObject("UndoSkinnyButtonControl_Right")))));
			m_acceptControlTypeHT.Add(ControlType.cRedoSkinnyButton, new DshbdCtrlImageParts(null, null, ((System.Drawing.Image)(resources.GetObject("RedoSkinnyButtonControl_Right")))));
			m_acceptControlTypeHT.Add(ControlType.cAppearanceCombo, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cAppearanceCombo1, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cAppearanceCombo2, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cAppearanceCombo3, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cAppearanceLight3, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cWorkspaceCombo, ctrlImageCmbo);
			m_acceptControlTypeHT.Add(ControlType.cViewportScaleCombo, ctrlImageCmbo);
		}
		/// <summary>
		/// Lays out every tool item into rows, sizes and centers the window in the preview, places
		/// the decorative controls, then lets SetVerticalScrollBarProperties decide on the scroll
		/// bar, which can call back into this method.
		/// </summary>
		internal void resizeWorker()
		{
			//get client rect for targeting preview.
			Rectangle rect = m_panelPreview.ClientRectangle;
			// Screen coordinates, because this window is positioned in screen space. A 400x300
			// client area becomes 396x296, offset 2 pixels right and down.
			rect.Location = m_panelPreview.PointToScreen(rect.Location);
			rect.Inflate(-2, -2);
			m_rect = rect;

			// With no children the window keeps its size and position; only m_rect is refreshed.
			if (Controls.Count == 0)
			{
				return;
			}

			int separationLocationY = -1;
			m_rowsArray.Clear();

			// Example: m_rect 396 wide gives 396 - (50 + 20 + 15) = 311 without the scroll bar and
			// 295 with it.
			int ctrlWidth;
			if( m_bShowScrollBar )
				ctrlWidth = m_rect.Width - (kLeftBlankWidth + kFormMargin * 2 + kRightEdge + kVertScrollBarWidth);
			else
				ctrlWidth = m_rect.Width - (kLeftBlankWidth + kFormMargin * 2 + kRightEdge);

			int ctrlLeft = kLeftBlankWidth;
			// Right edge of the item area; 311 + 50 = 361 in the example.
			int ctrlRight = ctrlWidth + kLeftBlankWidth;

			// A preview narrower than the fixed margins gives a negative width; both values are
			// clamped to 1, so every row falls back to left-to-right placement.
			if (ctrlWidth < 0)
			{
				ctrlWidth = 1;
				ctrlRight = 1;
			}

			// i is the first index of the current row and j stops at its break; c keeps the last
			// control scanned so the end-break test after the row sees what closed it.
			int top = m_rowTop;
			int i = 0;
			int rowCount = 0;
			int j = 0;
			Control c = null;
			while (i < Controls.Count)
			{
				int rowButtonCount = 0;
				int rowControlCount = 0;
				int rowSeparatorCount = 0;
				int rowMaxHeight = 0;

				// Scans up to the next row or end break, counting items and finding the tallest.
				// The decorative controls added first by PreviewInit fall in the first row's range
				// but match no type, so they are neither counted nor moved.
				for (j=i; j<Controls.Count; j++)
				{
					c = Controls[j] as Control;
					if (c is DropDshbdRowBreak || c is DropDshbdToolPanelEndBreak)
						break;
					if (c is DragDropDshbdButton)
						rowButtonCount++;
					else if (c is DropDshbdButtonSeparator)
						rowSeparatorCount++;
					else if (c is DragDropDshbdControl)
						rowControlCount++;  
					else
						continue;

					if (c.Height > rowMaxHeight)
						rowMaxHeight = c.Height;
				}
				// currently all buttons have 21 px height
				if (rowMaxHeight == 0)
					rowMaxHeight = kButtonSize;

				// Example: 3 buttons, 1 separator and 1 control need 3*21 + 2 + 42 + 2 = 109
				// pixels.
				int minRowWidth =
					rowButtonCount * kButtonSize +
					rowSeparatorCount * kSeparatorWidth +
					rowControlCount*kControlMinWidth+kRowBreakWidth;//, allowed rowbreak so one extra 

				// A row that fits is packed against the right edge, with controls sharing the
				// leftover width. Otherwise items run left to right at minimum sizes and may
				// extend past the visible width.
				if (minRowWidth < ctrlWidth)
				{

					// diveded evenly
					int midWidth = 0;
					// With ctrlWidth 311 and the row above: (311 - (63 + 2 + 2)) / 1 = 244. With
					// no controls, midWidth stays 0.
					if (rowControlCount != 0)
						midWidth =
							(ctrlWidth-
							(rowButtonCount*kButtonSize+
							rowSeparatorCount*2+kRowBreakWidth))/rowControlCount;

					int itemX = ctrlRight;
					// build row info
					ToolPanelRow aRow = new ToolPanelRow(true);
					// Walks backward from the break, so the break sits at the far right and each
					// earlier item goes to its left. The row is therefore recorded rightmost
					// first, which GetControlToDrop relies on.
					for (int k=j; k>=i; k--)
					{
						// j equals Controls.Count when the last row has no closing break, so that
						// index is skipped.
						if (k >= Controls.Count)
							continue;

						Control aControl = Controls[k] as Control;
						if (aControl is DragDropDshbdButton)
						{
							// Shorter items are centered vertically; a 21-pixel button in a
							// 25-pixel row sits 2 pixels below the row top.
							int itemTop = top + (rowMaxHeight - aControl.Height) / 2;
							aControl.Location = new Point (itemX - kButtonSize, itemTop);
							itemX -= kButtonSize;
						}
						else if (aControl is DropDshbdButtonSeparator)
						{
							aControl.Location = new Point (itemX - kSeparatorWidth, top);
							// Separators and breaks are stretched to the full row height.
							aControl.Height = rowMaxHeight;
							itemX -= kSeparatorWidth;
						}
						else if (aControl is DragDropDshbdControl)
						{
							int itemTop = top + (rowMaxHeight - aControl.Height) / 2;
							aControl.Location = new Point (itemX - midWidth, itemTop);
							aControl.Width = midWidth;
							itemX -= midWidth;
						}
						else if (aControl is DropDshbdRowBreak || aControl is DropDshbdToolPanelEndBreak)
						{
							aControl.Location = new Point (itemX - kRowBreakWidth, top);
							aControl.Height = rowMaxHeight;
							itemX -= kRowBreakWidth;
						}

						// store it's tool item for position
						if (aControl is DshbdToolPanelItem || aControl is DropDshbdToolPanelEndBreak)
							aRow.AddControl(aControl);
					}
					// The row rectangle starts kFormMargin left of the item area so drops just
					// left of the first item still hit the row; its height is the tallest item.
					aRow.Rect = new Rectangle(ctrlLeft - kFormMargin, top, (ctrlRight - ctrlLeft) + kFormMargin, rowMaxHeight);
					m_rowsArray.Add(aRow);
				}
				else
				{
					// just put left to right
					int itemWidth = kControlMinWidth;

					int itemX = ctrlLeft;
					// build row info
					ToolPanelRow aRow = new ToolPanelRow(false);
					for (int k=i; k<=j; k++)
					{
						if (k >= Controls.Count)
							continue;

						Control aControl = Controls[k] as Control;
						if (aControl is DragDropDshbdButton)
						{
							int itemTop = top + (rowMaxHeight - aControl.Height) / 2;
							aControl.Location = new Point (itemX, itemTop);
							itemX += kButtonSize;
						}
						else if (aControl is DropDshbdButtonSeparator)
						{
							aControl.Location = new Point (itemX, top);
							aControl.Height = rowMaxHeight;
							itemX += kSeparatorWidth;
						}
						else if (aControl is DragDropDshbdControl)
						{
							int itemTop = top + (rowMaxHeight - aControl.Height) / 2;
							aControl.Location = new Point (itemX, itemTop);
							aControl.Width = itemWidth;
							itemX += itemWidth;
						}
						else if (aControl is DropDshbdRowBreak || aControl is DropDshbdToolPanelEndBreak)
						{
							aControl.Location = new Point (itemX, top);
							aControl.Height = rowMaxHeight;
							itemX += kRowBreakWidth;
						}

						// store it's tool item for position
						if (aControl is DshbdToolPanelItem || aControl is DropDshbdToolPanelEndBreak)
							aRow.AddControl(aControl);
					}

					aRow.Rect = new Rectangle(ctrlLeft - kFormMargin, top, (ctrlRight - ctrlLeft) + kFormMargin, rowMaxHeight);
					m_rowsArray.Add(aRow);
				}

				// Rows are spaced by kRowSpacing. After the first end break, which closes the
				// first tool panel added, the separator line's Y is recorded and an extra
				// kTopSpacing gap follows.
				top = top + rowMaxHeight + kRowSpacing;
				if (c is DropDshbdToolPanelEndBreak && separationLocationY == -1)
				{
					separationLocationY = top;
					top = top + kTopSpacing;
				}
				// The next row starts just after the break that closed this one.
				i = j + 1;
			}

			// resize form.
			int fullHeight = top - m_rowTop + kTopSpacing;

			int finalHeight = fullHeight;
			// The window never grows taller than the preview minus kTopSpacing above and below;
			// the overflow is reached through the scroll bar.
			int maxHeight = m_rect.Height - kTopSpacing*2;
			if (finalHeight > maxHeight)
				finalHeight = maxHeight;


			// Reverses the ctrlWidth calculation except for the two kFormMargin, then caps the
			// result just inside the preview.
			int finalWidth = ctrlWidth + kLeftBlankWidth + kRightEdge;
			if(m_bShowScrollBar)
				finalWidth += kVertScrollBarWidth;
			if (finalWidth > m_rect.Width) // don't over the main frame
				finalWidth = m_rect.Width - 1;

			// set the size first cuz it will change the location also
			Size = new Size(finalWidth, finalHeight);

			// calc and set the location follows the size
			int x, y;

			// Centered in m_rect: a 376-pixel window in a 396-pixel m_rect at screen x 102 lands
			// at 102 + 10 = 112.
			if (finalWidth < m_rect.Width)
				x = m_rect.Location.X + (m_rect.Width - finalWidth) / 2;
			else
				x = m_rect.Location.X;

			if (finalHeight < m_rect.Height)
				y = m_rect.Location.Y + (m_rect.Height - finalHeight) / 2;
			else
				y = m_rect.Location.Y;

			// Goes through setLocation so the pin handler does not snap the window back.
			setLocation(new Point(x, y));

			// These placements read this.Height, so they must come after the size is set.
			SetSizeAndLocationOfOtherControls(separationLocationY);
			
			// also set the vertical scroll bar.
			SetVerticalScrollBarProperties(fullHeight);
		}

		//Procedure to control whether we need the vertical scroll bar, put it in display or hide it.
		private void SetVerticalScrollBarProperties(int fullHeight)
		{
			// Layout is redone only when the scroll bar is switched on or off, because that flag
			// changes ctrlWidth in resizeWorker. While it stays on, only the bar's geometry and
			// range are refreshed.
			if( fullHeight > this.Height )
			{
				if( !m_bShowScrollBar )
				{
					m_bShowScrollBar = true;
					m_vScrollBar.Visible = true;
					resizeWorker();
				}
				this.m_vScrollBar.Location = new System.Drawing.Point(this.Width-kVertScrollBarWidth,0);
				this.m_vScrollBar.Height = this.Height;
				
				// somtimes we need to leave some space at the end.
				// 1. little padding after the break line
				// 2. the mouse hits the buttom of the scroll will scroll only 10, not enough to see until the end.
				this.m_vScrollBar.Maximum = fullHeight - this.Height + kFormMargin;
				this.m_vScrollBar.SmallChange = kFormMargin;
				this.m_vScrollBar.LargeChange = kFormMargin*2;
			}
			else
			{
				if( m_bShowScrollBar )
				{
					m_bShowScrollBar = false;
					// Leaving scroll mode puts the first row back at the unscrolled top before the
					// relayout.
					m_rowTop = kTopSpacing;
					m_vScrollBar.Visible = false;
					resizeWorker();
				}
			}

		}

		private void SetSizeAndLocationOfOtherControls(int toolpanelSeparationLocationY)
		{
			// left color bar part
			m_leftColorBar.Size = new System.Drawing.Size(kLeftBlankWidth*3/5, this.Height);
			m_leftColorBar.Location = new System.Drawing.Point(0,0);

			const int panelIcon_size = kLeftBlankWidth/2;
			m_panelIcon.Size = new System.Drawing.Size(panelIcon_size, panelIcon_size);
			m_panelIcon.Location = new System.Drawing.Point(kFormMargin, m_rowTop-(panelIcon_size-kButtonSize)/2);

			m_toolpanelSeparation.Size = new System.Drawing.Size(this.Width, 1);
			// -1 means no end break was laid out, so the line is hidden.
			if( toolpanelSeparationLocationY != -1 )
			{
				m_toolpanelSeparation.Location = new System.Drawing.Point(0, toolpanelSeparationLocationY);
				m_toolpanelSeparation.Visible=true;
			}
			else
			{
				m_toolpanelSeparation.Visible=false;
			}
		}

		#region Public interface
		public Panel Panel
		{
			get { return m_panel; }
			set { m_panel = value; }
		}

		public Hashtable AcceptedControlTypeHT
		{
			// Exposes the live table itself, not a copy.
			get { return m_acceptControlTypeHT; }
		}

		public DshbdPanelPreview PanlePreview
		{
			get { return m_panelPreview; }
		}

		public void SelectButton(ToolbarItemBase tbb)
		{
			// A null item clears the active control; any other item is looked up without updating
			// the tree.
			if (tbb == null)
			{
				SelectButton((Control)null, tbb, false);
				return;
			}

			SelectButton(tbb, false);
		}

		public void SelectButton(ToolbarItemBase tbb, bool updateTree)
		{
			foreach (Control c in Controls)
			{
				DshbdToolPanelItem dshbdButton = c as DshbdToolPanelItem;
				// Matching is by reference on ToolbarItem. If no child holds tbb, nothing changes,
				// including m_selected.
				if (dshbdButton != null && dshbdButton.ToolbarItem == tbb)
				{
					SelectButton(c, tbb, updateTree);
					return;
				}
			}
		}


		public void SelectButton(Control c, ToolbarItemBase tbb, bool updateTree)
		{
			// take the win form out of focus when user select another item, if not
			// when the user clicks on command list box, tree view the form actions don't work.
			Owner.Activate();
			// A null control clears the container's active control but leaves m_selected as it
			// was.
			if (c == null)
			{
				//unselect activeControl
				if(Controls.Count>0)
					Controls[0].GetContainerControl().ActiveControl = null;
				return;
			}
			
			c.Select();
			m_selected = tbb;

			if (updateTree)
			{
				// With updateTree the owner is cast to MainForm and asked to select the same item
				// in its tree.
				MainForm owner=Owner as MainForm;
				owner.SelectPanelItemInTree(m_panel, tbb);
			}
		}

		public void UpdatePreview(ToolbarItemBase selected)
		{
			// Order matters: the controls must be rebuilt before layout, and laid out before the
			// selection is restored and the tree synced.
			PreviewInit(m_panel);
			resizeWorker();
		
			SelectButton(selected, true);
		}

		internal void SetPanelIcon(Panel panel)
		{
			// Uses the small image name when it is non-empty and falls back to the large name;
			// with neither, the icon is cleared.
			string largeImageName =panel.SmallImage!=null && panel.SmallImage.Length>0 ? panel.SmallImage : panel.LargeImage;
			if(largeImageName !=null)
				m_panelIcon.Image = BitmapCache.GetImage(largeImageName, true, true);
			else
				m_panelIcon.Image = null;
		}

		#endregion
		#region Preview support

		internal void PreviewInit(Panel panel)
		{
			// A null panel leaves the preview unchanged.
			if( panel==null )
				return;
				
			// Children are appended in layout order, because resizeWorker walks Controls by index.
			// The decorative controls go first and are skipped by the row logic.
			m_panel = panel;
			this.Text = panel.Name;

			SuspendLayout();

			clearControls();
			// The previous item controls were just disposed, so the old selection is dropped.
			m_selected = null;
			Controls.Add(m_rightBorder);
			Controls.Add(m_leftBorder);
			Controls.Add(m_bottomBorder);
			Controls.Add(m_topBorder);
			Controls.Add(m_vScrollBar);
			// Keeps the bar's visibility in step with the scroll flag, because Controls.Clear does
			// not reset it.
			this.m_vScrollBar.Visible = m_bShowScrollBar;

			Controls.Add(m_panelIcon);
			SetPanelIcon(panel);
			m_panelIcon.Visible = !(m_panelIcon.Image==null); // hide it when it doesn't have any icons.
			Controls.Add(m_toolpanelSeparation);
			Controls.Add(m_leftColorBar);
			Controls.Add(m_insetionMarker);

			// put controls
			CustomizationSection cs = m_panel.CustomizationSection;

			//Add all up and down tool panel controls
			for( int i=0; i<2; i++ )
			{
				ToolPanel toolpanel = null;
				if (i==0)
				{
					toolpanel = m_panel.UpperToolPanel;
				}
				else
				{
					toolpanel = m_panel.LowerToolPanel;
				}

				if( toolpanel != null )
				{
					foreach (object tbItem in toolpanel.ToolbarItems)
					{
						if (tbItem is ToolbarButton)
						{
							ToolbarButton tbButton=(ToolbarButton)tbItem;
							if (tbButton.IsRowBreak) // row break
								addRowBreak(tbButton);
							else if(tbButton.IsSeparator)
								addSeparator(tbButton);
							else
							{
								// A plain button shows the images of the macro it runs.
								Macro macro = cs.getMacroForToolbarButton(tbButton);
								addButton(getStandaloneOrCustomResourceDllBitmap(cs, macro.SmallImage, macro.LargeImage), tbButton);
							}
						}
						else if (tbItem is ToolbarControl)
						{
							ToolbarControl tbControl = tbItem as ToolbarControl;
							addControl(tbControl);
						}
						else if (tbItem is ToolbarFlyout)
						{
							ToolbarFlyout tbFlyout=tbItem as ToolbarFlyout;
							string mainSmallImage, mainLargeImage;
							// The flyout's images are used only when both names were found;
							// otherwise the button is added with no image.
							getToolbarImageForFlyout(tbFlyout, out mainSmallImage, out mainLargeImage);
							if (mainSmallImage != null && mainLargeImage != null)
								addButton(getStandaloneOrCustomResourceDllBitmap(cs, mainSmallImage, mainLargeImage), tbFlyout);
							else
								addButton(null, tbFlyout);
						}
						else
						{
							// An unrecognised item still gets a blank button, so it takes a slot
							// in the row.
							addButton(null, null);
						}
					}

					// add ToolPanel break info
					addToolPanelEndBreak(toolpanel);
				}
			}
			ResumeLayout(false); // look better!!! don't resize, it will look like the height changed.
		}

		internal void displayPanel(ToolbarItemBase selectButton)
		{
			// Layout runs before Show so the window first appears at its final size and position.
			resize();

			SelectButton(selectButton);
			Show();
		}

		private void addSeparator(ToolbarButton tb)
		{
			Label seperator = new DropDshbdButtonSeparator(tb);
			seperator.Width = kSeparatorWidth;
			// Initial height only; resizeWorker stretches separators to the row height.
			seperator.Height = 23;
			seperator.BorderStyle = BorderStyle.Fixed3D;
			Controls.Add(seperator);
		}

		private void addButton(System.Drawing.Bitmap bitmap, ToolbarItemBase tbItem)
		{
			Button button = new DragDropDshbdButton(tbItem);
			button.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			button.FlatAppearance.BorderSize = 0;
			button.AllowDrop = true;
			button.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// Flat, borderless square of kButtonSize; with a null bitmap the button stays blank.
			button.Width = button.Height = kButtonSize;
			if (bitmap != null)
				button.Image = bitmap;

			Controls.Add(button);
		}

		private void addControl(ToolbarControl tbCtrl)
		{
			DragDropDshbdControl ctrl = null;
			// A control type missing from the table is not added at all.
			DshbdCtrlImageParts ctrlImageParts = m_acceptControlTypeHT[tbCtrl.ControlType] as DshbdCtrlImageParts;
			if (ctrlImageParts != null)
			{
				ctrl = new DragDropDshbdControl(tbCtrl, ctrlImageParts);
				if (ctrl != null)
				{
					// Height comes from the first available image part, middle then left then
					// right, plus the bottom padding. resizeWorker uses it for row height and sets
					// the width itself.
					int bottomOffset = ctrl.Padding.Bottom;
					if (ctrlImageParts.MidPart != null)
						ctrl.Height = ctrlImageParts.MidPart.Height + bottomOffset;
					else if (ctrlImageParts.LeftPart != null)
						ctrl.Height = ctrlImageParts.LeftPart.Height + bottomOffset;
					else if(ctrlImageParts.RightPart != null)
						ctrl.Height = ctrlImageParts.RightPart.Height + bottomOffset;
					else
						ctrl.Height = 0;
					ctrl.AllowDrop = true;

					Controls.Add(ctrl);
				}

			}
		}

		private void addRowBreak(ToolbarItemBase tbItem)
		{
			DropDshbdRowBreak ctrl = new DropDshbdRowBreak(tbItem);
			// Only the width is set here; resizeWorker sets position and height.
			ctrl.Width = kRowBreakWidth;
			Controls.Add(ctrl);
		}

		private void addToolPanelEndBreak( ToolPanel tp )
		{
			DropDshbdToolPanelEndBreak ctrl = new DropDshbdToolPanelEndBreak(tp);
			ctrl.Width = kRowBreakWidth;
			Controls.Add(ctrl);
		}

		private void clearControls()
		{
			// Copied first because Clear empties the collection the disposal loop walks.
			Control[] oldControls = new Control[Controls.Count];
			Controls.CopyTo(oldControls, 0);
			Controls.Clear();
			// Chrome controls are reused; only the tool item controls built by PreviewInit are released.
			foreach (Control c in oldControls)
			{
				if (c is DragDropDshbdButton || c is DropDshbdButtonSeparator || c is DragDropDshbdControl ||
					c is DropDshbdRowBreak || c is DropDshbdToolPanelEndBreak)
					c.Dispose();
			}
		}

		private System.Drawing.Bitmap getStandaloneOrCustomResourceDllBitmap(CustomizationSection custSection, string smallImageName, string largeImageName)
		{
			// A name BitmapCache accepts as a resource ID is used as is; other names go through
			// MainForm.decoratedName for this customization section first.
			if (BitmapCache.isValidResourceId(smallImageName))
				return BitmapCache.GetImage(smallImageName, largeImageName, true);
			else
			{
				string small = MainForm.decoratedName(smallImageName, custSection);
				string large = MainForm.decoratedName(largeImageName, custSection);

				return BitmapCache.GetImage(small, large, true);
			}
		}

		#endregion Preview support
		internal void resize()
		{
			resizeWorker();
		}

		static private void getToolbarImageForFlyout(ToolbarFlyout tbf, out string smallImage, out string largeImage)
		{
			// Returns the flyout's own images when UseOwnIcon is set. Otherwise it finds the tool
			// panel the flyout refers to by alias and takes the images of that panel's first item,
			// recursing when that item is another flyout. Outputs stay null for a null flyout, a
			// missing file or panel, an empty panel, or a separator.
			smallImage = largeImage = null;
			if (tbf == null)
				return;
			else if (tbf.UseOwnIcon)
			{
				smallImage = tbf.SmallImage;
				largeImage = tbf.LargeImage;
				return;
			}

			CustomizationSection refCui = MainForm.GetCUIFileFromGroup(tbf.MenuGroup);
			if(refCui!=null)
			{
				// If no icon defined, get icon from child.
				ToolPanel refPanel=
					refCui.MenuGroup.ToolPanels.FindToolPanelWithAlias(tbf.UnqualifiedAlias);
				if(refPanel!=null && refPanel.ToolbarItems.Count>0)
				{
					ToolbarItemBase toolbarItemChild=refPanel.ToolbarItems[0];
					ToolbarButton tbc = toolbarItemChild as ToolbarButton;
					ToolbarFlyout tfc = toolbarItemChild as ToolbarFlyout;

					if (tbc != null && !tbc.IsSeparator)
					{
						smallImage = tbc.MenuMacroReference.macro.SmallImage;
						largeImage = tbc.MenuMacroReference.macro.LargeImage;
					}
					if (tfc != null)
						getToolbarImageForFlyout(tfc, out smallImage, out largeImage);
				}
			}
		}
		
		#region Drag&Drop handling

		protected override void OnDragEnter(DragEventArgs drgevent)
		{
			// workaround :
			//	result (from internet forum) Windows apps by default return the DragDropEffects.Scroll dragResult 
			//	for drag events over an empty space. It happens not only because of the drop target 
			//	behavior but because of the DefWindowProc. Your app handles WM_DROP message
			//	and doesn't call DefWindowProc in case of DROPEFFECT_NONE, so these app don't know
			//	what the mouse is over the control.
			drgevent.Effect = DragDropEffects.All;
			base.OnDragEnter (drgevent);
		}

		protected override void OnDragLeave(EventArgs e)
		{
			Refresh();
			base.OnDragLeave (e);
		}

		protected override void OnDragDrop(DragEventArgs drgevent)
		{
			base.OnDragDrop(drgevent);

			// The drop point is converted to client coordinates to match the row rectangles.
			Point pt = this.PointToClient(new Point(drgevent.X, drgevent.Y));
			Control controlToDrop = GetControlToDrop(pt);
			// A drop outside every row, or on the right half of a break, is cancelled. For a break
			// at Left 100 and width 2, the cutoff is x 101.
			if (controlToDrop == null ||
				((controlToDrop is DropDshbdRowBreak || controlToDrop is DropDshbdToolPanelEndBreak) &&
				 pt.X >= (controlToDrop.Left + controlToDrop.Width / 2)))
			{
				DragDropPanelHelper.ClearDragSource();
			}
			else
			{
				DragDropPanelHelper.OnDragDrop(controlToDrop, drgevent);
			}
		}

		protected override void OnDragOver(DragEventArgs drgevent)
		{
			base.OnDragOver(drgevent);

			Point pt = this.PointToClient(new Point(drgevent.X, drgevent.Y));
			Control controlToDrop = GetControlToDrop(pt);
			if (controlToDrop == null || 
				((controlToDrop is DropDshbdRowBreak || controlToDrop is DropDshbdToolPanelEndBreak) &&
				 pt.X >= (controlToDrop.Left + controlToDrop.Width / 2)) )
			{
				// Same rejection test as the drop; rejected spots show no drop effect and hide the
				// insertion marker.
				drgevent.Effect = DragDropEffects.None;
				m_insetionMarker.Visible = false;
			}
			else
			{
				DragDropPanelHelper.OnDragOver(controlToDrop, drgevent);
			}
		}
		

		private Control GetControlToDrop(Point dragPt)
		{
			ToolPanelRow row = null;
			// Takes the first row whose rectangle holds the point.
			foreach (ToolPanelRow r in m_rowsArray)
				if (r.Rect.Contains(dragPt))
				{
					row = r;
					break;
				}

			if (row == null)
				return null;
			// Returns the first control, scanning left to right on screen, whose right edge is at
			// or past the point. Right-to-left rows were recorded rightmost first, so their scan
			// runs from the last index down. A null entry ends the search with no target.
			if (row.RightToLeft)
			{
				for (int i=row.ControlCount()-1; i>=0; i--)
				{
					Control aControl = row.GetControl(i);
					if (aControl == null)
						return null;
					if (dragPt.X <= aControl.Right)
							return aControl;
				}
				return null;
			}
			else
			{
				for (int i=0; i<row.ControlCount(); i++)
				{
					Control aControl = row.GetControl(i);
					if (aControl == null)
						return null;
					if (dragPt.X <= aControl.Right)
						return aControl;
				}
				return null;
			}
		}

		internal ToolPanelRow FindRowByControl( Control ctrl )
		{
			// Compares by reference; returns null for a control not recorded in any row, or before
			// the first layout.
			foreach( ToolPanelRow row in m_rowsArray )
			{
				for( int i=0 ; i<row.ControlCount() ; i++ )
				{
					if( ctrl == row.GetControl(i) )
					{
						return row;
					}
				}
			}
			return null;
		}
		
		#endregion
	}
}
