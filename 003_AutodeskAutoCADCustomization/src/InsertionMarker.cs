/*
 * Draws an insertion marker in the system highlight colour: a 2-pixel bar along the top and bottom
 * edges joined by a 2-pixel line down the centre. DrawInsertionMarker sizes it to a row's height
 * and places it at a control edge.
 */
using System.Drawing;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Summary description for InsertionMarker.
	/// </summary>
	internal class InsertionMarker : Label
	{
		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);

			Graphics g = e.Graphics;

			int margin = 2;

			Point[] pointsTop = new Point[]
			{
				new Point(0,0),
				new Point(this.Width, 0),
				new Point(this.Width, margin),
				new Point(0, margin)
			};

			g.FillPolygon(SystemBrushes.Highlight,pointsTop);

			using (Pen pen = new Pen(SystemColors.Highlight,2)) g.DrawLine(pen, this.Width/2,0,this.Width/2,this.Height);

			int bottom = this.Height;

			Point[] pointsBottom = new Point[]
			{
				new Point(0,bottom),
				new Point(this.Width, bottom),
				new Point(this.Width, bottom - margin),
				new Point(0, bottom - margin)
			};

			g.FillPolygon(SystemBrushes.Highlight,pointsBottom);
		}
	}
}
