/*
 * Panel that paints its own double-buffered grey frame, 2 pixels wide, just outside the padded
 * client area, and redraws it on every resize.
 */
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
	using System.Drawing;
	using System.Drawing.Drawing2D;

	class BorderPanel : System.Windows.Forms.Panel
	{
		public BorderPanel()
		{
			SetStyle(ControlStyles.ResizeRedraw, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.DoubleBuffer, true);
		}

		protected override void OnPaint(System.Windows.Forms.PaintEventArgs e)
		{
			base.OnPaint(e);
			e.Graphics.SmoothingMode = SmoothingMode.HighQuality;

			int offset = 2;
			// Grows the padded area by offset on each side plus one pixel: with Width 100 and
			// padding 4 all round, x is 2 and width is 97, drawn as 96, so the frame ends at 98.
			Rectangle bounds = new Rectangle(this.Padding.Left - offset,this.Padding.Top - offset, 
				this.Width - this.Padding.Left - this.Padding.Right + 2 * offset + 1,
				this.Height - this.Padding.Top - this.Padding.Bottom + 2 * offset + 1);
			Pen borderColor = new Pen(Color.FromArgb(151, 161, 171), 2);
			e.Graphics.DrawRectangle(borderColor, bounds.X, bounds.Y, bounds.Width - 1, bounds.Height - 1);
			borderColor.Dispose();
		}
	}
}
