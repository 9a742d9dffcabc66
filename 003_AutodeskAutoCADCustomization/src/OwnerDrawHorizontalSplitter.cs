/*
 * Splitter that paints itself as a vertical grey gradient with a dark one-pixel border and three
 * light dots centred as a grip.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
	class OwnerDrawHorizontalSplitter : Splitter
	{
		public OwnerDrawHorizontalSplitter()
		{
			SetStyle(ControlStyles.ResizeRedraw, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.DoubleBuffer, true);
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			e.Graphics.SmoothingMode = SmoothingMode.HighQuality;

			// Leaves a one-pixel margin on the left and right.
			Rectangle bounds = new Rectangle(1, 0, this.Width - 2, this.Height);
			LinearGradientBrush horizBrush = new LinearGradientBrush(bounds, Color.FromArgb(209, 207, 226),
				Color.FromArgb(140, 140, 155), LinearGradientMode.Vertical);
			e.Graphics.FillRectangle(horizBrush, bounds);
			Pen borderColor = new Pen(Color.FromArgb(119, 119, 119), 1);
			e.Graphics.DrawRectangle(borderColor, bounds.X, bounds.Y, bounds.Width - 1, bounds.Height - 1);
			SolidBrush sb = new SolidBrush(Color.FromArgb(236, 239, 243));
			// Dot radius is half the usable height. With Height 7 the radius is 3 and each dot is
			// 6 pixels wide; the side dots are shifted 9 pixels, leaving 3 pixels between
			// neighbours.
			int radius = (Height - 1) / 2;
			Rectangle dot = new Rectangle((this.Width - 1) / 2 - radius, (this.Height - 1) / 2 - radius, 2 * radius, 2 * radius);
			e.Graphics.FillEllipse(sb, dot);
			Rectangle dot2 = dot;
			dot2.Offset(-3 * radius, 0);
			e.Graphics.FillEllipse(sb, dot2);
			Rectangle dot3 = dot;
			dot3.Offset(3 * radius, 0);
			e.Graphics.FillEllipse(sb, dot3);
			horizBrush.Dispose();
			borderColor.Dispose();
			sb.Dispose();
		}

	}; // End of class
}
