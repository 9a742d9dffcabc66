/*
 * Prompts the user in the active document's editor for a selection boundary and hands its
 * coordinates back through ref parameters. Each Get method runs its own prompt sequence, so any
 * one can be called alone. A method returns false as soon as a prompt ends with anything but OK,
 * and the ref values are written only after every prompt has succeeded.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.Utilities.PointCloud
{
    public enum BoundaryType { Circle, Polygon, Rectangle }

    /// <summary>
    /// Asks for a selection boundary in the drawing: a circle (centre, radius), a rectangle (two
    /// corners) or a polygon (points until Enter). The share of the points selected is not
    /// counted (0). False when the user cancels.
    /// </summary>
    public class AcMapBoundaryJigNet
    {
        private readonly Point3d basePoint;
        private readonly BoundaryType type;

        public AcMapBoundaryJigNet(double x, double y, double z, BoundaryType type)
        {
            basePoint = new Point3d(x, y, z);
            this.type = type;
        }

        /// <summary>
        /// The editor is looked up on each use, so prompts go to whichever document is active at
        /// the time of the call.
        /// </summary>
        private static Editor Editor { get { return Application.DocumentManager.MdiActiveDocument.Editor; } }

        public bool GetCircleParams(ref double cx, ref double cy, ref double radius, ref double[] processedPercentage)
        {
            PromptPointResult centre = Editor.GetPoint("\nSpecify center point: ");
            if (centre.Status != PromptStatus.OK) return false;
            PromptDoubleResult r = Editor.GetDistance(new PromptDistanceOptions("\nSpecify radius: "));
            if (r.Status != PromptStatus.OK) return false;
            // Only X and Y of the centre are kept. A cancel at the radius prompt returns before
            // this line and leaves cx, cy and radius unchanged.
            cx = centre.Value.X; cy = centre.Value.Y; radius = r.Value;
            return true;
        }

        public bool GetBoxParams(ref double minx, ref double miny, ref double maxx, ref double maxy, ref double height, ref double distanceFromGround, ref double[] processedPercentage)
        {
            PromptPointResult a = Editor.GetPoint("\nSpecify first corner: ");
            if (a.Status != PromptStatus.OK) return false;
            PromptPointResult b = Editor.GetPoint("\nSpecify opposite corner: ");
            if (b.Status != PromptStatus.OK) return false;
            // The corners are normalised whatever order they are picked in: picking (5,2) and then
            // (1,8) gives minx 1, maxx 5, miny 2 and maxy 8.
            minx = System.Math.Min(a.Value.X, b.Value.X); maxx = System.Math.Max(a.Value.X, b.Value.X);
            miny = System.Math.Min(a.Value.Y, b.Value.Y); maxy = System.Math.Max(a.Value.Y, b.Value.Y);
            height = 0; distanceFromGround = 0;
            return true;
        }

        public bool GetPolygonParams(ref double[] ptsWithZ, ref double height, ref double distanceFromGround, ref double[] processedPercentage)
        {
            var pts = new System.Collections.Generic.List<double>();
            while (true)
            {
                var options = new PromptPointOptions(pts.Count == 0 ? "\nSpecify first point: " : "\nSpecify next point or [Enter to close]: ");
                // pts holds x, y and z for each point, so 9 values means three points. Enter is
                // accepted only from then on, which makes a polygon have at least three vertices.
                options.AllowNone = pts.Count >= 9;
                PromptPointResult p = Editor.GetPoint(options);
                // None comes only from Enter while AllowNone is set. Any other status, such as
                // Escape, abandons the polygon and leaves ptsWithZ untouched.
                if (p.Status == PromptStatus.None) break;
                if (p.Status != PromptStatus.OK) return false;
                pts.Add(p.Value.X); pts.Add(p.Value.Y); pts.Add(p.Value.Z);
            }
            // The result is a flat array x0, y0, z0, x1, ..., with length three times the number
            // of points.
            ptsWithZ = pts.ToArray();
            height = 0; distanceFromGround = 0;
            return true;
        }
    }
}
