// Stand-in for the CAD program's Autodesk.AutoCAD.Geometry 2D types and point collections: points,
// vectors and planes with the real arithmetic.
using System;
using System.Collections;
using System.Collections.Generic;

namespace Autodesk.AutoCAD.Geometry
{
    [Serializable]
    public struct Point2d
    {
        public Point2d(double x, double y) { X = x; Y = y; }

        public double X { get; private set; }
        public double Y { get; private set; }

        public static Point2d Origin { get { return new Point2d(0, 0); } }

        public Vector2d GetVectorTo(Point2d point) { return new Vector2d(point.X - X, point.Y - Y); }

        public double GetDistanceTo(Point2d point) { return GetVectorTo(point).Length; }

        public static Point2d operator +(Point2d p, Vector2d v) { return new Point2d(p.X + v.X, p.Y + v.Y); }

        public static Vector2d operator -(Point2d a, Point2d b) { return b.GetVectorTo(a); }

        public override string ToString() { return "(" + X + "," + Y + ")"; }
    }

    [Serializable]
    public partial struct Vector2d
    {
        public Vector2d(double x, double y) { X = x; Y = y; }

        public double X { get; private set; }
        public double Y { get; private set; }

        public double Length { get { return Math.Sqrt(X * X + Y * Y); } }

        /// <summary>The angle from the X axis, counter-clockwise, from 0 to 2 pi.</summary>
        public double Angle
        {
            get
            {
                double a = Math.Atan2(Y, X);
                return a < 0 ? a + 2 * Math.PI : a;
            }
        }

        public Vector2d GetNormal() { double l = Length; return new Vector2d(X / l, Y / l); }

        public static Vector2d operator *(double s, Vector2d v) { return new Vector2d(s * v.X, s * v.Y); }

        public static Vector2d operator /(Vector2d v, double s) { return new Vector2d(v.X / s, v.Y / s); }

        /// <summary>Turned counter-clockwise by the angle (radians).</summary>
        public Vector2d RotateBy(double angle)
        {
            double c = Math.Cos(angle), s = Math.Sin(angle);
            return new Vector2d(X * c - Y * s, X * s + Y * c);
        }

        public override string ToString() { return "(" + X + "," + Y + ")"; }
    }

    /// <summary>A plane by origin and normal; its X axis follows the arbitrary axis rule.</summary>
    public sealed class Plane
    {
        public Plane() : this(Point3d.Origin, Vector3d.ZAxis) { }

        public Plane(Point3d origin, Vector3d normal) { PointOnPlane = origin; Normal = normal.GetNormal(); }

        public Point3d PointOnPlane { get; private set; }
        public Vector3d Normal { get; private set; }

        internal Point2d ToPlane(Point3d point)
        {
            Vector3d x = Normal.GetPerpendicularVector(), y = Normal.CrossProduct(x);
            Vector3d v = PointOnPlane.GetVectorTo(point);
            return new Point2d(v.DotProduct(x), v.DotProduct(y));
        }
    }

    public partial class Point2dCollection : IEnumerable
    {
        private readonly List<Point2d> points = new List<Point2d>();

        public int Count { get { return points.Count; } }

        public int Add(Point2d value) { points.Add(value); return points.Count - 1; }

        public IEnumerator GetEnumerator() { return points.GetEnumerator(); }
    }

    public class Point3dCollection : IEnumerable
    {
        private readonly List<Point3d> points = new List<Point3d>();

        public Point3dCollection() { }

        public Point3dCollection(Point3d[] points) { this.points.AddRange(points); }

        public int Count { get { return points.Count; } }

        public Point3d this[int index] { get { return points[index]; } }

        public int Add(Point3d value) { points.Add(value); return points.Count - 1; }

        public Point3d[] ToArray() { return points.ToArray(); }

        public IEnumerator GetEnumerator() { return points.GetEnumerator(); }
    }
}

namespace Autodesk.AutoCAD.Geometry
{
    /// <summary>Viewport numbers for transient graphics; the console host has no viewports.</summary>
    public class IntegerCollection { }

    /// <summary>The box around points.</summary>
    public struct Extents3d
    {
        private bool set;

        public Point3d MinPoint { get; private set; }
        public Point3d MaxPoint { get; private set; }

        public Extents3d(Point3d min, Point3d max) : this() { MinPoint = min; MaxPoint = max; set = true; }

        public void AddPoint(Point3d point)
        {
            if (!set)
            {
                MinPoint = MaxPoint = point;
                set = true;
                return;
            }
            MinPoint = new Point3d(Math.Min(MinPoint.X, point.X), Math.Min(MinPoint.Y, point.Y), Math.Min(MinPoint.Z, point.Z));
            MaxPoint = new Point3d(Math.Max(MaxPoint.X, point.X), Math.Max(MaxPoint.Y, point.Y), Math.Max(MaxPoint.Z, point.Z));
        }
    }

    public abstract class Curve2d
    {
        /// <summary>The points where the curves meet, or null when they do not.</summary>
        public Point2d[] IntersectWith(Curve2d entity)
        {
            List<Point2d> points = new List<Point2d>();
            if (this is LineSegment2d && entity is LineSegment2d)
            {
                LineSegment2d a = (LineSegment2d)this, b = (LineSegment2d)entity;
                Vector2d d = a.StartPoint.GetVectorTo(a.EndPoint), e = b.StartPoint.GetVectorTo(b.EndPoint);
                double denominator = d.X * e.Y - d.Y * e.X;
                if (Math.Abs(denominator) > 1e-15)
                {
                    Vector2d w = a.StartPoint.GetVectorTo(b.StartPoint);
                    double s = (w.X * e.Y - w.Y * e.X) / denominator, u = (w.X * d.Y - w.Y * d.X) / denominator;
                    if (s >= -1e-12 && s <= 1 + 1e-12 && u >= -1e-12 && u <= 1 + 1e-12)
                        points.Add(a.StartPoint + s * d);
                }
            }
            else if (this is CircularArc2d && entity is CircularArc2d)
            {
                CircularArc2d a = (CircularArc2d)this, b = (CircularArc2d)entity;
                double d = a.Center.GetDistanceTo(b.Center);
                if (d > 1e-12 && d <= a.Radius + b.Radius + 1e-12 && d >= Math.Abs(a.Radius - b.Radius) - 1e-12)
                {
                    double along = (d * d + a.Radius * a.Radius - b.Radius * b.Radius) / (2 * d);
                    double h = Math.Sqrt(Math.Max(0, a.Radius * a.Radius - along * along));
                    Vector2d u = a.Center.GetVectorTo(b.Center).GetNormal();
                    Point2d m = a.Center + along * u;
                    points.Add(new Point2d(m.X - h * u.Y, m.Y + h * u.X));
                    if (h > 1e-12)
                        points.Add(new Point2d(m.X + h * u.Y, m.Y - h * u.X));
                }
            }
            else
            {
                // Every pair that is not two lines or two circles is treated here as one circle
                // and one line, so a curve of any other Curve2d kind fails the cast with an
                // exception, unlike AutoCAD, whose IntersectWith also intersects other curve kinds
                // such as elliptical arcs and splines.
                CircularArc2d circle = (this as CircularArc2d) ?? (CircularArc2d)entity;
                LineSegment2d line = (this as LineSegment2d) ?? (LineSegment2d)entity;
                Vector2d d = line.StartPoint.GetVectorTo(line.EndPoint), f = circle.Center.GetVectorTo(line.StartPoint);
                double qa = d.X * d.X + d.Y * d.Y, qb = 2 * (f.X * d.X + f.Y * d.Y), qc = f.X * f.X + f.Y * f.Y - circle.Radius * circle.Radius;
                double discriminant = qb * qb - 4 * qa * qc;
                if (discriminant >= 0)
                    foreach (double s in new[] { (-qb - Math.Sqrt(discriminant)) / (2 * qa), (-qb + Math.Sqrt(discriminant)) / (2 * qa) })
                        if (s >= -1e-12 && s <= 1 + 1e-12 && (points.Count == 0 || discriminant > 0))
                            points.Add(line.StartPoint + s * d);
            }
            return points.Count == 0 ? null : points.ToArray();
        }
    }

    public sealed class LineSegment2d : Curve2d
    {
        public LineSegment2d(Point2d point1, Point2d point2) { StartPoint = point1; EndPoint = point2; }

        public LineSegment2d(Point2d point, Vector2d vector) : this(point, point + vector) { }

        public Point2d StartPoint { get; private set; }
        public Point2d EndPoint { get; private set; }
    }

    /// <summary>A full circle.</summary>
    public sealed class CircularArc2d : Curve2d
    {
        public CircularArc2d(Point2d center, double radius) { Center = center; Radius = radius; }

        public Point2d Center { get; private set; }
        public double Radius { get; private set; }
    }

    public sealed class LineSegment3d
    {
        public LineSegment3d(Point3d point1, Point3d point2) { StartPoint = point1; EndPoint = point2; }

        public Point3d StartPoint { get; private set; }
        public Point3d EndPoint { get; private set; }

        /// <summary>The point where the segments meet, or null when they do not.</summary>
        public Point3d[] IntersectWith(LineSegment3d entity)
        {
            Vector3d d = StartPoint.GetVectorTo(EndPoint), e = entity.StartPoint.GetVectorTo(entity.EndPoint), w = StartPoint.GetVectorTo(entity.StartPoint);
            Vector3d n = d.CrossProduct(e);
            double nn = n.DotProduct(n);
            if (nn < 1e-24 || Math.Abs(w.DotProduct(n)) > 1e-9 * Math.Sqrt(nn) * Math.Max(1, w.Length))
                return null;
            double s = w.CrossProduct(e).DotProduct(n) / nn, u = w.CrossProduct(d).DotProduct(n) / nn;
            if (s < -1e-12 || s > 1 + 1e-12 || u < -1e-12 || u > 1 + 1e-12)
                return null;
            return new[] { StartPoint + s * d };
        }
    }
}
