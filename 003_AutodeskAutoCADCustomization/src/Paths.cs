/*
 * Builds closed GraphicsPath outlines of a rectangle inset by a margin on each side, with chosen
 * corners rounded and the rest left square. The integer, Point/Size and PointF/SizeF overloads
 * only wrap their input in a RectangleF and forward it to the RectangleF overload. That overload
 * traces the outline clockwise from the top-left corner. Omitted [Optional] arguments arrive as 0,
 * 0 and Corner.None, which gives a plain rectangle with no inset.
 */
namespace Autodesk.AutoCAD.Customization
{
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using System.Runtime.InteropServices;

	internal class Paths
	{
        public Paths()
        {
        }

        /// <summary>
        /// Bit flags combined with |, so All is 15, and each corner is tested by masking.
        /// </summary>
        public enum Corner
        {
            None=0,
            TopLeft=1,
            TopRight=2,
            BottomLeft=4,
            BottomRight=8,
            All=1|2|4|8
        }
 
        public static GraphicsPath RoundedRect(Rectangle rect, [Optional]int cornerradius, [Optional]int margin, [Optional]Paths.Corner roundedcorners)
        {
            return RoundedRect(new RectangleF(rect.Left, rect.Top,
                                                rect.Width, rect.Height), 
                                                            cornerradius, 
                                                            margin, 
                                                            roundedcorners);

        }

        public static GraphicsPath RoundedRect(Point location, Size size, [Optional]int cornerradius, [Optional]int margin, [Optional]Paths.Corner roundedcorners)
        {
            return RoundedRect(new RectangleF(location.X, location.Y,
                                                size.Width, size.Height), 
                                                            cornerradius, 
                                                            margin, 
                                                            roundedcorners);

        }

        public static GraphicsPath RoundedRect(PointF location, SizeF size, [Optional]int cornerradius, [Optional]int margin, [Optional]Paths.Corner roundedcorners)
        {
            return RoundedRect(new RectangleF(location.X, location.Y, 
                                                size.Width, size.Height), 
                                                            cornerradius, 
                                                            margin, 
                                                            roundedcorners);

        }

        public static GraphicsPath RoundedRect(int x, int y, int width, int height, [Optional]int cornerradius, [Optional]int margin, [Optional]Paths.Corner roundedcorners)
        {
            return RoundedRect(new RectangleF(x, y,
                                                width, height), 
                                                            cornerradius, 
                                                            margin, 
                                                            roundedcorners);

        }

        // Create a GraphicsPath with rounded corners
        public static GraphicsPath RoundedRect(RectangleF rect, [Optional]int cornerradius, [Optional]int margin, [Optional]Paths.Corner roundedcorners)
        {
            // Declare local vars
            GraphicsPath roundPath = new GraphicsPath();
            // Every segment ends where the next begins. The sides run between points radius in
            // from the inset corners, so a square corner's two lines and a rounded corner's arc
            // join the sides at the same points. For the sides to run forward, 2 * radius must not
            // exceed the width or height less 2 * margin.
            float x = rect.X;
            float y = rect.Y;
            float width = rect.Width;
            float height = rect.Height;

            float marg = margin;
            float radius = cornerradius;

            // Arc angles are in degrees measured clockwise because y grows downward: 180 to 270 is
            // top-left, 270 to 360 top-right, 0 to 90 bottom-right and 90 to 180 bottom-left.
            roundPath.StartFigure();

            // top left corner 
            if ((roundedcorners & Paths.Corner.TopLeft) == Paths.Corner.TopLeft)
                roundPath.AddArc(new RectangleF(x + marg, y + marg, 2 * radius, 2 * radius), 180, 90);
            else
            {
                // For rect (0,0,100,50) with margin 2 and radius 10, a square top-left corner runs
                // from (2,12) to (2,2) to (12,2), the same ends the arc in box (2,2,20,20) would
                // have.
                roundPath.AddLine(new PointF(x + marg, y + marg + radius), new PointF(x + marg, y + marg));
                roundPath.AddLine(new PointF(x + marg, y + marg), new PointF(x + marg + radius, y + marg));
            }

            // top side
            roundPath.AddLine(new PointF(x + marg + radius , y + marg), new PointF(x + width - marg - radius, y + marg));

            // top right corner
            if ((roundedcorners & Paths.Corner.TopRight) == Paths.Corner.TopRight)
                roundPath.AddArc(new RectangleF(x + width - marg - (2 * radius), y + marg, 2 * radius, 2 * radius), 270, 90);
            else
            {
                // A square top-right corner runs across to the inset corner, then down by radius.
                roundPath.AddLine(new PointF(x + width - marg - radius , y + marg), new PointF(x + width - marg, y + marg));
                roundPath.AddLine(new PointF(x + width - marg , y + marg), new PointF( x + width - marg, y + marg + radius));
            }

            // right side
            roundPath.AddLine(new PointF(x + width - marg , y + marg + radius), new PointF(x + width - marg , y + height - marg - radius));

            // bottom right corner
            if ((roundedcorners & Paths.Corner.BottomRight) == Paths.Corner.BottomRight)
                roundPath.AddArc(new RectangleF(x + width - marg - (2 * radius), y + height - marg - (2 * radius), 2 * radius, 2 * radius), 0, 90);
            else
            {
                // A square bottom-right corner runs down to the inset corner, then left by radius.
                roundPath.AddLine(new PointF(x + width - marg , y + height - marg - radius), new PointF(x + width - marg , y + height - marg));
                roundPath.AddLine(new PointF(x + width - marg , y + height - marg), new PointF(x + width - marg - radius , y + height - marg));
            }

            // bottom side
            roundPath.AddLine(new PointF(x + width - marg - radius, y + height - marg), new PointF(x + marg + radius , y + height - marg));

            // bottom left corner
            if ((roundedcorners & Paths.Corner.BottomLeft) == Paths.Corner.BottomLeft)
                roundPath.AddArc(new RectangleF(x +  marg, y + height - marg - (2 * radius), 2 * radius, 2 * radius), 90, 90);
            else
            {
                // A square bottom-left corner runs left to the inset corner, then up by radius;
                // the left side after it ends at the figure's start point.
                roundPath.AddLine(new PointF(x + marg + radius , y + height - marg), new PointF(x + marg , y + height - marg));
                roundPath.AddLine(new PointF(x + marg , y + height - marg), new PointF( x + marg , y + height - marg - radius));
            }

            // left side
            roundPath.AddLine(new PointF(x + marg , y + height - marg - radius), new PointF(x + marg , y + marg + radius));

            // Marks the figure closed, so the start point gets a line join rather than end caps
            // when stroked.
            roundPath.CloseFigure();

            // The caller owns the returned path and should dispose it.
            return roundPath;
            
        }
    }
}
