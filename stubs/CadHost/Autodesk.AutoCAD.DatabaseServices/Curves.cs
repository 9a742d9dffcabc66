// Stand-in for the CAD program's curves (Autodesk.AutoCAD.DatabaseServices.Curve, Line, the
// lightweight Polyline with bulges and the 3D Polyline3d), with their real geometry.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Autodesk.AutoCAD.DatabaseServices
{
    /// <summary>Parameters run from 0 at the start, one per vertex (per segment for polylines).</summary>
    [Serializable]
    public abstract class Curve : Entity
    {
        /// <summary>Only some curves (lines) take new end points.</summary>
        public virtual Point3d StartPoint { get { throw new Exception(ErrorStatus.NotApplicable); } set { throw new Exception(ErrorStatus.NotApplicable); } }

        public virtual Point3d EndPoint { get { throw new Exception(ErrorStatus.NotApplicable); } set { throw new Exception(ErrorStatus.NotApplicable); } }

        public virtual bool Closed { get; set; }

        public abstract double EndParam { get; }

        public abstract Point3d GetPointAtParameter(double value);
    }

    [Serializable]
    public sealed class Line : Curve
    {
        private Point3d start, end;

        public Line() { }

        public Line(Point3d pointer1, Point3d pointer2) { start = pointer1; end = pointer2; }

        public override Point3d StartPoint { get { return start; } set { start = value; } }
        public override Point3d EndPoint { get { return end; } set { end = value; } }

        public double Angle { get { return new Vector2d(end.X - start.X, end.Y - start.Y).Angle; } }

        /// <summary>
        /// Parameters run from 0 to 1 across the line here; in AutoCAD a line's parameter is the
        /// distance from its start, so its EndParam is its length.
        /// </summary>
        public override double EndParam { get { return 1; } }

        public override Point3d GetPointAtParameter(double value) { return start + value * start.GetVectorTo(end); }

        public override void TransformBy(Matrix3d transform)
        {
            start = start.TransformBy(transform);
            end = end.TransformBy(transform);
        }
    }

    /// <summary>A circular arc counter-clockwise from its start angle to its end angle (radians
    /// from the X axis); its parameter is the angle from the start.</summary>
    [Serializable]
    public sealed class Arc : Curve
    {
        public Point3d Center { get; set; }
        public double Radius { get; set; }
        public double StartAngle { get; set; }
        public double EndAngle { get; set; }

        private double Sweep
        {
            get
            {
                double sweep = EndAngle - StartAngle;
                while (sweep <= 0) sweep += 2 * Math.PI;
                return sweep;
            }
        }

        public override Point3d StartPoint { get { return GetPointAtParameter(0); } }
        public override Point3d EndPoint { get { return GetPointAtParameter(Sweep); } }
        public override double EndParam { get { return Sweep; } }

        public override Point3d GetPointAtParameter(double value)
        {
            double a = StartAngle + value;
            return new Point3d(Center.X + Radius * Math.Cos(a), Center.Y + Radius * Math.Sin(a), Center.Z);
        }

        /// <summary>
        /// Any matrix is applied, a non-uniform scale included, with the radius taken from the
        /// moved start point; AutoCAD refuses a non-uniform scale of an arc with an error.
        /// </summary>
        public override void TransformBy(Matrix3d transform)
        {
            Point3d start = StartPoint.TransformBy(transform), end = EndPoint.TransformBy(transform);
            Center = Center.TransformBy(transform);
            Radius = Center.DistanceTo(start);
            StartAngle = Math.Atan2(start.Y - Center.Y, start.X - Center.X);
            EndAngle = Math.Atan2(end.Y - Center.Y, end.X - Center.X);
        }
    }

    /// <summary>The older 2D polyline: vertices with bulges at one elevation.</summary>
    [Serializable]
    public sealed class Polyline2d : Curve
    {
        internal const string DxfName = "POLYLINE";

        /// <summary>
        /// The vertices sit in one lightweight polyline, with no vertex objects to enumerate; in
        /// AutoCAD a 2D polyline's vertices are database objects of their own.
        /// </summary>
        internal readonly Polyline Shape = new Polyline();

        public double Elevation { get { return Shape.Elevation; } }
        public override bool Closed { get { return Shape.Closed; } set { Shape.Closed = value; } }
        public override Point3d StartPoint { get { return Shape.StartPoint; } }
        public override Point3d EndPoint { get { return Shape.EndPoint; } }
        public override double EndParam { get { return Shape.EndParam; } }
        public override Point3d GetPointAtParameter(double value) { return Shape.GetPointAtParameter(value); }
    }

    /// <summary>The lightweight polyline: 2D vertices with bulges at one elevation.</summary>
    [Serializable]
    public sealed partial class Polyline : Curve
    {
        internal const string DxfName = "LWPOLYLINE";

        [Serializable]
        private struct Vertex
        {
            public Point2d Point;
            public double Bulge, StartWidth, EndWidth;
        }

        private readonly List<Vertex> vertices = new List<Vertex>();

        public Polyline() { Normal = Vector3d.ZAxis; }

        public Polyline(int vertices) : this() { }

        public double Elevation { get; set; }

        public Vector3d Normal { get; set; }

        /// <summary>The polyline's coordinate system (its plane through the origin).</summary>
        public Matrix3d Ecs
        {
            get
            {
                Vector3d z = Normal.GetNormal(), x = z.GetPerpendicularVector();
                return Matrix3d.FromAxes(Point3d.Origin, x, z.CrossProduct(x), z);
            }
        }

        public int NumberOfVertices { get { return vertices.Count; } }

        public void AddVertexAt(int index, Point2d pt, double bulge, double startWidth, double endWidth)
        {
            vertices.Insert(index, new Vertex { Point = pt, Bulge = bulge, StartWidth = startWidth, EndWidth = endWidth });
        }

        /// <summary>Keeps the first vertices (all when not reusing) or removes them all.</summary>
        public void Reset(bool reuse, int vertices)
        {
            if (!reuse)
                this.vertices.Clear();
            else if (vertices < this.vertices.Count)
                this.vertices.RemoveRange(vertices, this.vertices.Count - vertices);
        }

        public double GetStartWidthAt(int index) { return vertices[index].StartWidth; }

        public double GetEndWidthAt(int index) { return vertices[index].EndWidth; }

        /// <summary>Takes over the vertices of a 2D polyline (the old one is left as it is).</summary>
        public void ConvertFrom(Entity entity, bool transferId)
        {
            // transferId is ignored and the old polyline stays in its drawing; in AutoCAD, true
            // hands the old entity's id and place in the drawing over to this polyline.
            Polyline2d old = entity as Polyline2d;
            if (old == null)
                throw new Exception(ErrorStatus.NotApplicable);
            vertices.Clear();
            vertices.AddRange(old.Shape.vertices);
            Elevation = old.Elevation;
            Closed = old.Closed;
            Layer = old.Layer;
        }

        public Point2d GetPoint2dAt(int index) { return vertices[index].Point; }

        public Point3d GetPoint3dAt(int index)
        {
            Point2d p = vertices[index].Point;
            return new Point3d(p.X, p.Y, Elevation).TransformBy(Ecs);
        }

        public void SetPointAt(int index, Point2d pt) { Vertex v = vertices[index]; v.Point = pt; vertices[index] = v; }

        public double GetBulgeAt(int index) { return vertices[index].Bulge; }

        public void SetBulgeAt(int index, double bulge) { Vertex v = vertices[index]; v.Bulge = bulge; vertices[index] = v; }

        public override Point3d StartPoint { get { return GetPoint3dAt(0); } }

        public override Point3d EndPoint { get { return Closed ? StartPoint : GetPoint3dAt(vertices.Count - 1); } }

        public override double EndParam { get { return Closed ? vertices.Count : vertices.Count - 1; } }

        public override Point3d GetPointAtParameter(double value)
        {
            // A parameter past the end is not refused: an open polyline gives its last vertex and
            // a closed one runs on past its closing segment, where AutoCAD throws for a parameter
            // out of range.
            int i = Math.Min((int)Math.Floor(value), vertices.Count - 1);
            if (i == vertices.Count - 1 && !Closed)
                return GetPoint3dAt(i);
            Point2d a = vertices[i].Point, b = vertices[(i + 1) % vertices.Count].Point;
            double t = value - i, bulge = vertices[i].Bulge;
            Point2d p;
            if (bulge == 0)
                p = a + t * a.GetVectorTo(b);
            else
            {
                // An arc segment: the bulge is the tangent of a quarter of its included angle.
                double angle = 4 * Math.Atan(bulge), chord = a.GetDistanceTo(b);
                double radius = chord / (2 * Math.Sin(Math.Abs(angle) / 2));
                Vector2d u = a.GetVectorTo(b).GetNormal();
                double h = radius * Math.Cos(angle / 2) * Math.Sign(bulge);
                Point2d center = new Point2d((a.X + b.X) / 2 - u.Y * h, (a.Y + b.Y) / 2 + u.X * h);
                double start = Math.Atan2(a.Y - center.Y, a.X - center.X) + t * angle;
                p = new Point2d(center.X + radius * Math.Cos(start), center.Y + radius * Math.Sin(start));
            }
            return new Point3d(p.X, p.Y, Elevation).TransformBy(Ecs);
        }

        /// <summary>The area enclosed as if closed, arc segments included.</summary>
        public double Area
        {
            get
            {
                double area = 0;
                for (int i = 0; i < vertices.Count; i++)
                {
                    Point2d a = vertices[i].Point, b = vertices[(i + 1) % vertices.Count].Point;
                    area += a.X * b.Y - b.X * a.Y;
                    double bulge = i < vertices.Count - 1 || Closed ? vertices[i].Bulge : 0;
                    if (bulge != 0)
                    {
                        double angle = 4 * Math.Atan(bulge), chord = a.GetDistanceTo(b);
                        double radius = chord / (2 * Math.Sin(Math.Abs(angle) / 2));
                        area += radius * radius * (angle - Math.Sin(angle));
                    }
                }
                return Math.Abs(area / 2);
            }
        }
    }

    public enum Poly3dType { SimplePoly }

    /// <summary>A 3D polyline of straight segments; in a drawing, enumerating it gives the ids of
    /// its vertices, objects of their own there.</summary>
    [Serializable]
    public sealed partial class Polyline3d : Curve, System.Collections.IEnumerable
    {
        internal const string DxfName = "POLYLINE";

        internal readonly List<Point3d> points = new List<Point3d>();
        private readonly List<long> vertices = new List<long>();

        /// <summary>Each point's vertex is added to the drawing when first asked for.</summary>
        public System.Collections.IEnumerator GetEnumerator()
        {
            if (Database == null)
                throw new Exception(ErrorStatus.NotInDatabase);
            // Vertex objects are made and added to the drawing only when the polyline is
            // enumerated; in AutoCAD they are added with the polyline itself.
            for (int i = 0; i < points.Count; i++)
            {
                if (i == vertices.Count)
                    vertices.Add(0);
                if (Database.Lookup(vertices[i]) == null)
                    vertices[i] = Database.AddObject(new PolylineVertex3d { Owner = Handle.Value, Index = i }).Value;
            }
            return vertices.Take(points.Count).Select(h => new ObjectId(Database, h)).ToList().GetEnumerator();
        }

        public Polyline3d() { }

        public Polyline3d(Poly3dType type, Point3dCollection vertices, bool closed)
        {
            points.AddRange(vertices.ToArray());
            Closed = closed;
        }

        public override Point3d StartPoint { get { return points[0]; } }

        public override Point3d EndPoint { get { return Closed ? points[0] : points[points.Count - 1]; } }

        public override double EndParam { get { return Closed ? points.Count : points.Count - 1; } }

        public override Point3d GetPointAtParameter(double value)
        {
            int i = Math.Min((int)Math.Floor(value), points.Count - 1);
            if (i == points.Count - 1 && !Closed)
                return points[i];
            Point3d a = points[i], b = points[(i + 1) % points.Count];
            return a + (value - i) * a.GetVectorTo(b);
        }

        /// <summary>Joins an open 3D polyline or line that shares an end point with this one.</summary>
        public override void JoinEntity(Entity secondaryEntity)
        {
            List<Point3d> other;
            if (secondaryEntity is Polyline3d && !((Polyline3d)secondaryEntity).Closed)
                other = ((Polyline3d)secondaryEntity).points.ToList();
            else if (secondaryEntity is Line)
                other = new List<Point3d> { ((Line)secondaryEntity).StartPoint, ((Line)secondaryEntity).EndPoint };
            else
                throw new Exception(ErrorStatus.NotApplicable);
            if (Closed)
                throw new Exception(ErrorStatus.NotApplicable);
            const double tolerance = 1e-6;
            if (EndPoint.DistanceTo(other[other.Count - 1]) <= tolerance || StartPoint.DistanceTo(other[0]) <= tolerance)
                other.Reverse();
            if (EndPoint.DistanceTo(other[0]) <= tolerance)
                points.AddRange(other.Skip(1));
            else if (StartPoint.DistanceTo(other[other.Count - 1]) <= tolerance)
                points.InsertRange(0, other.Take(other.Count - 1));
            else
                throw new Exception(ErrorStatus.InvalidInput);
        }
    }

    /// <summary>A vertex of a 3D polyline: its position is its polyline's point at its index,
    /// and moving it moves that point.</summary>
    [Serializable]
    public sealed class PolylineVertex3d : Vertex
    {
        internal long Owner;
        internal int Index;

        private Polyline3d Polyline { get { return (Polyline3d)Database.Lookup(Owner); } }

        public Point3d Position
        {
            get { return Polyline.points[Index]; }
            set { Polyline3d polyline = Polyline; polyline.UpgradeOpen(); polyline.points[Index] = value; }
        }
    }
}
