/*
 * Container panel with a clickable header bar that collapses the panel to a 40-pixel strip and
 * expands it back to its saved height. Moving the mouse over the top 32 pixels highlights the
 * title and shows a hand cursor. A press there toggles Expanded, which resizes, hides or restores
 * child controls, repaints and raises Collapsed. Child visibility is kept in a name-keyed table
 * while collapsed so expanding can restore it, and UpdateControlState can rewrite that table so
 * only one named child reappears. OnPaint redraws the header gradient, optional icon, chevron and
 * title on each repaint.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.ComponentModel;
using System.Windows.Forms;

using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.Customization
{
	public class CollapsiblePanel : System.Windows.Forms.Panel
	{
		private System.ComponentModel.Container components = null;
		private System.Windows.Forms.ImageList _ilCollapsibelPanel;

		private string mHeaderText;
		private int mMinHeight;
		/// <summary>
		/// Height remembered before collapsing and restored on expand; 0 means no height has been
		/// recorded yet.
		/// </summary>
		private int mHeight;
		private Icon mIcon;
		private bool mEnableExpand = true;
		private bool mExpanded;
		private bool mHighlighted;
		private bool mCollapsible = true;
		/// <summary>
		/// Maps each child control's Name to its Visible value as it was when the panel collapsed.
		/// </summary>
		Hashtable mControlState;

		public CollapsiblePanel()
		{
			InitializeComponent();

			mHeight = 0;
			mExpanded = true;
			mHighlighted = false;
			mControlState = new Hashtable();

			SetStyle(ControlStyles.ResizeRedraw, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.DoubleBuffer, true);
			SetStyle(ControlStyles.SupportsTransparentBackColor, true);
			SetStyle(ControlStyles.ContainerControl, true);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
				if (components != null)
					components.Dispose();
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
 			DockPadding.Bottom = 4;
			DockPadding.Left = 4;
			DockPadding.Right = 4;
			DockPadding.Top = 4;

 			Name = "CollapsiblePanel";
		}

		/// <summary>
		/// Clamps the height to MinimumHeight. Collapsing sets Height to 40, so with a
		/// MinimumHeight above 40 the collapsed panel stays at that minimum instead.
		/// </summary>
		protected override void OnResize(EventArgs e)
		{
			Size sz = this.Size;
			if (sz.Height < mMinHeight)
			{
				sz.Height = mMinHeight;
				this.Size = sz;
			}

			base.OnResize(e);
		}

		/// <summary>
		/// Toggles only for presses in the top 32 pixels of a collapsible panel, and only when
		/// MainForm.mainTab.checkRightPanel accepts this panel.
		/// </summary>
		protected override void OnMouseDown(System.Windows.Forms.MouseEventArgs e)
		{
			if (!mCollapsible)
				return;
			if (e.Y > 32)
				return;
			MainForm mainTab = MainForm.mainTab;
			if (!mainTab.checkRightPanel(this))
				return;
			Expanded = !Expanded;
			this.Refresh();
		}

		protected override void OnMouseLeave(EventArgs e)
		{
			if (mHighlighted)
			{
				mHighlighted = false;
				Invalidate();
			}
		}

		/// <summary>
		/// Tracks whether the pointer is over the header band and invalidates only when the
		/// highlight state changes, so moves inside one band cause no repaint.
		/// </summary>
		protected override void OnMouseMove(MouseEventArgs e)
		{
			bool invalidate = false;
			if ((e.Y <= 32) && mCollapsible)
			{
				System.Windows.Forms.Cursor.Current = Cursors.Hand;
				if (mHighlighted != true)
				{
					mHighlighted = true;
					invalidate = true;
				}
			}
			else
			{
				System.Windows.Forms.Cursor.Current = Cursors.Default;
				if (mHighlighted)
				{
					mHighlighted = false;
					invalidate = true;
				}
			}
			if (invalidate)
				Invalidate();
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			e.Graphics.SmoothingMode = SmoothingMode.HighQuality;

			GraphicsPath path;

			StringFormat stringFormat = new StringFormat();
			stringFormat.Alignment = StringAlignment.Near;
			stringFormat.LineAlignment = StringAlignment.Center;
			stringFormat.Trimming = StringTrimming.EllipsisCharacter;
			stringFormat.FormatFlags = StringFormatFlags.NoWrap;

			// Layout: the grey body fill starts at y 16, behind the header, and the header bar
			// spans y 2 to 26, inset 2 pixels from each side.
			RectangleF WorkArea = new RectangleF(0, 40, this.Width, this.Height - 40);
			RectangleF Text = new RectangleF(0, 16, this.Width, this.Height - 16);
			RectangleF Bar = new RectangleF(2, 2, this.Width - 4, 24);

			SolidBrush backgroundColor = new SolidBrush(Color.FromArgb(151, 161, 171));

			if (mExpanded)
			{
				path = Paths.RoundedRect(Text, 5, 1, Paths.Corner.None);
				e.Graphics.FillPath(backgroundColor, path);
				path.Dispose();
			}

			if (mExpanded)
				path = Paths.RoundedRect(Bar, 5, 1, Paths.Corner.None);
			else
				path = Paths.RoundedRect(Bar, 5, 1, Paths.Corner.None);

			LinearGradientBrush headerBrush = new LinearGradientBrush(Bar, Color.FromArgb(255, 255, 255), SystemColors.Control, LinearGradientMode.Vertical);
			e.Graphics.FillPath(headerBrush, path);

			Pen borderPen = new Pen(Color.FromArgb(151, 161, 171), 2);
			e.Graphics.DrawRectangle(borderPen, Bar.X, Bar.Y, Bar.Width, Bar.Height - 1);

			Pen whitePen = new Pen(Color.White, 1);
			// A collapsed panel gets a white outline around the bar; when expanded the path is
			// just replaced, so the final Dispose below frees the current one.
			if (mExpanded)
			{
				path.Dispose();
				path = Paths.RoundedRect(Text, 5, 1, Paths.Corner.None);
			}
			else
				e.Graphics.DrawPath(whitePen, path);

			RectangleF headerBounds;

			if (mIcon != null)
			{
				using (Icon sizedIcon = new Icon(mIcon, new Size(32, 32)))
					e.Graphics.DrawIcon(sizedIcon, new System.Drawing.Rectangle(4, 8, 32, 32));
				// Shifts the title right to x 40 to clear the 32-pixel icon drawn at x 4.
				headerBounds = new RectangleF(40, 2, Width - 64, 24);
			}
			else
				headerBounds = new RectangleF(8, 2, Width - 24, 24);

			if (mCollapsible)
			{
				// The chevron bitmap's top-left pixel colour is made transparent before the bitmap
				// is drawn at the right edge.
				Bitmap bmp = (Bitmap)GlobalResources.GetObject((mExpanded) ? "dblChevUp.bmp" : "dblChevDn.bmp");
				bmp.MakeTransparent(bmp.GetPixel(0, 0));
				e.Graphics.DrawImage(bmp, new System.Drawing.Rectangle(this.Width - 16, 10, 12, 12));
			}

			// Create font and brush.  
			Font drawFont = new Font("Tahoma", 8, FontStyle.Bold);
			Brush drawBrush = (mHighlighted) ? new SolidBrush(Color.FromArgb(66, 142, 255)) : new SolidBrush(Color.FromArgb(0, 0, 0));
			// Draw string to screen.  
			e.Graphics.DrawString(mHeaderText, drawFont, drawBrush, headerBounds, stringFormat);

			backgroundColor.Dispose();
			headerBrush.Dispose();
			borderPen.Dispose();
			whitePen.Dispose();
			path.Dispose();
			stringFormat.Dispose();
			drawFont.Dispose();
			drawBrush.Dispose();
		}

		public delegate void ExpandedEventHandler(object sender, EventArgs args);
		public event ExpandedEventHandler Collapsed;

		public bool EnableExpanded
		{
			get { return mEnableExpand; }
			set { mEnableExpand = value; }
		}

		public bool Expanded
		{
			get { return mExpanded; }
			// Ignored entirely while EnableExpanded is false, so Collapse and Expand then do
			// nothing.
			set
			{
				if (!mEnableExpand)
					return;
				mExpanded = value;
				ChangeHeight();
				Invalidate();
			}
		}

		[DefaultValue("Title"), Description("Panel text."),
		Localizable(true), Category("Appearance"),
		Browsable(true)]
		public string HeaderText
		{
			get { return mHeaderText; }
			set
			{
				mHeaderText = value;
				Invalidate();
			}
		}

		[DefaultValue(false), Category("Appearance"),
		Description("Shows the panel highlighted (selected)")]
		public bool Highlighted
		{
			get { return mHighlighted; }
			set { mHighlighted = value; }
		}

		[Description("Icon"),
		DefaultValue(typeof(Icon), ""), Localizable(true),
		Category("Appearance")]
		public Icon Icon
		{
			get { return mIcon; }
			set
			{
				mIcon = value;
				Invalidate();
			}
		}

		[Localizable(false), Category("Appearance"),
		DefaultValue(typeof(Icon), ""), Description("MinimumHeight")]
		public int MinimumHeight
		{
			get { return mMinHeight; }
			set { mMinHeight = value; }
		}

		[DefaultValue(typeof(Icon), ""),
		Localizable(false), Description("Collapsible"),
		Category("Appearance")]
		public bool Collapsible
		{
			get { return mCollapsible; }
			set { mCollapsible = value; }
		}

		public void Collapse()
		{
			if (Expanded)
				Expanded = false;
		}

		public void Expand()
		{
			if (Expanded != true)
				Expanded = true;
		}

		public void FireCollapsedEvent()
		{
			if (Collapsed != null)
				Collapsed(this, new EventArgs());
		}

		/// <summary>
		/// Collapsing saves the current height, e.g. 200, and shrinks to 40; expanding restores
		/// 200. On the first expand with no saved height, the current height is recorded instead of
		/// changed. Collapsed fires in both directions.
		/// </summary>
		private void ChangeHeight()
		{
			// hide child controls if collapsing
			if (mExpanded != true)
			{
				HideChildControls();
				mHeight = this.Height;
				this.Height = 40;
			}
			else
				// reset the height if expanding
			{
				if (mHeight == 0)
					mHeight = this.Height;
				else
					this.Height = mHeight;
				ShowChildControls();
			}

			FireCollapsedEvent();
		}

		private bool IsThereVisibleChildControl()
		{
			try
			{
				foreach (Control c in Controls)
				{
					if (c.Visible)
						return true; // found one visible child
				}
				return false; // didn't find any visible child
			}
			catch
			{
				return false; // no controls, return false
			}
		}

		private void HideChildControls()
		{
			// get children's status and hide
			if (!IsThereVisibleChildControl())
				return;

			mControlState.Clear();
			foreach (Control c in Controls)
			{
				mControlState.Add(c.Name, c.Visible);
				c.Visible = false;
			}
		}

		private void ShowChildControls()
		{
			// A single child is always shown, whatever its saved state.
			if (Controls.Count == 1)
			{
				Controls[0].Visible = true;
				return;
			}
			foreach(Control c in Controls)
			{
				// Children with no saved entry, such as ones added while collapsed, become
				// visible.
				if (mControlState.ContainsKey(c.Name))
					c.Visible = (bool)mControlState[c.Name];
				else
					c.Visible = true;
			}
		}

		/// <summary>
		/// Acts only while collapsed and when a child with that name exists (case-insensitive). It
		/// then rewrites the saved states so that this child alone becomes visible on the next
		/// expand.
		/// </summary>
		internal void UpdateControlState(string ControlToBeShown)
		{
			if (mExpanded)
				return;

			bool foundControl = false;
			foreach(Control c in Controls)
			{
				if (Util.IsEqualNoCase(ControlToBeShown, c.Name))
				{
					foundControl = true;
					break;
				}
			}
			if (!foundControl)
				return;

			mControlState.Clear();
			foreach (Control c in Controls)
			{
				if (Util.IsEqualNoCase(ControlToBeShown, c.Name))
					mControlState.Add(c.Name, true);
				else
					mControlState.Add(c.Name, false);
			}
		}

		private ImageList ilCollapsibelPanel
		{
			get { return _ilCollapsibelPanel; }
			set { _ilCollapsibelPanel = value; }
		}

	} // end of class Collapsible Panel
}
