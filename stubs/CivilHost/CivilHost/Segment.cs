// Stand-in for the civil add-on's plan geometry: a straight or circular segment (an arc given by
// its bulge, as polylines give it), with lengths, points along it and the projection of a point.
using System;
using Autodesk.AutoCAD.Geometry;

namespace CivilHost
{
    [Serializable]
    internal struct Segment
    {
        public Point2d Start, End;
        public double Bulge;

        public Segment(Point2d start, Point2d end, double bulge) { Start = start; End = end; Bulge = bulge; }

        public bool IsArc { get { return Bulge != 0; } }

        private double Sweep { get { return 4 * Math.Atan(Bulge); } }

        public double Radius { get { return IsArc ? Start.GetDistanceTo(End) / (2 * Math.Sin(Math.Abs(Sweep) / 2)) : 0; } }

        public Point2d Center
        {
            get
            {
                Vector2d u = Start.GetVectorTo(End).GetNormal();
                double h = Radius * Math.Cos(Sweep / 2) * Math.Sign(Bulge);
                return new Point2d((Start.X + End.X) / 2 - u.Y * h, (Start.Y + End.Y) / 2 + u.X * h);
            }
        }

        public double Length { get { return IsArc ? Radius * Math.Abs(Sweep) : Start.GetDistanceTo(End); } }

        public Segment Reversed { get { return new Segment(End, Start, -Bulge); } }

        /// <summary>The point at a distance from the start and the unit direction there.</summary>
        public Point2d PointAt(double distance, out Vector2d direction)
        {
            if (!IsArc)
            {
                direction = Start.GetVectorTo(End).GetNormal();
                return Start + distance * direction;
            }
            Point2d c = Center;
            double r = Radius, a = Math.Atan2(Start.Y - c.Y, Start.X - c.X) + Math.Sign(Bulge) * distance / r;
            direction = new Vector2d(-Math.Sin(a) * Math.Sign(Bulge), Math.Cos(a) * Math.Sign(Bulge));
            return new Point2d(c.X + r * Math.Cos(a), c.Y + r * Math.Sin(a));
        }

        /// <summary>The distance along the segment of the point's foot on it (unclamped for lines,
        /// NaN for arcs when the foot is off the arc) and the offset, positive to the right.</summary>
        public double Project(Point2d point, out double offset)
        {
            if (!IsArc)
            {
                Vector2d u = Start.GetVectorTo(End).GetNormal();
                Vector2d v = Start.GetVectorTo(point);
                offset = v.X * u.Y - v.Y * u.X;
                return v.X * u.X + v.Y * u.Y;
            }
            Point2d c = Center;
            double r = Radius, sweep = Sweep;
            double a0 = Math.Atan2(Start.Y - c.Y, Start.X - c.X), a = Math.Atan2(point.Y - c.Y, point.X - c.X);
            double delta = (a - a0) * Math.Sign(sweep);
            while (delta < 0) delta += 2 * Math.PI;
            while (delta >= 2 * Math.PI) delta -= 2 * Math.PI;
            double distanceFromCenter = c.GetDistanceTo(point);
            // Right of a counter-clockwise arc is away from the centre.
            offset = (distanceFromCenter - r) * Math.Sign(sweep);
            return delta <= Math.Abs(sweep) + 1e-12 ? delta * r : double.NaN;
        }
    }
}
