// Stand-in for the CAD program's Autodesk.AutoCAD.Geometry: points, vectors and 4x4 transformation
// matrices with the real arithmetic.
using System;

namespace Autodesk.AutoCAD.Geometry
{
    [Serializable]
    public struct Point3d
    {
        public Point3d(double x, double y, double z) { X = x; Y = y; Z = z; }

        public Point3d(double[] xyz) : this(xyz[0], xyz[1], xyz[2]) { }

        public double X { get; private set; }
        public double Y { get; private set; }
        public double Z { get; private set; }

        public static Point3d Origin { get { return new Point3d(0, 0, 0); } }

        public Vector3d GetVectorTo(Point3d point) { return new Vector3d(point.X - X, point.Y - Y, point.Z - Z); }

        public double DistanceTo(Point3d point) { return GetVectorTo(point).Length; }

        public Point3d RotateBy(double angle, Vector3d vector, Point3d centerPoint) { return TransformBy(Matrix3d.Rotation(angle, vector, centerPoint)); }

        /// <summary>
        /// Coordinates are compared exactly here, with no tolerance, unlike AutoCAD, whose Point3d
        /// equality accepts points that differ by no more than the global tolerance
        /// (Tolerance.Global).
        /// </summary>
        public static bool operator ==(Point3d a, Point3d b) { return a.X == b.X && a.Y == b.Y && a.Z == b.Z; }

        public static bool operator !=(Point3d a, Point3d b) { return !(a == b); }

        public override bool Equals(object obj) { return obj is Point3d && this == (Point3d)obj; }

        public override int GetHashCode() { return X.GetHashCode() ^ Y.GetHashCode() ^ Z.GetHashCode(); }

        public double[] ToArray() { return new[] { X, Y, Z }; }

        /// <summary>The point's coordinates in the plane's own X and Y axes.</summary>
        public Point2d Convert2d(Plane plane) { return plane.ToPlane(this); }

        public static Point3d operator +(Point3d p, Vector3d v) { return new Point3d(p.X + v.X, p.Y + v.Y, p.Z + v.Z); }

        public static Point3d operator -(Point3d p, Vector3d v) { return new Point3d(p.X - v.X, p.Y - v.Y, p.Z - v.Z); }

        public static Vector3d operator -(Point3d a, Point3d b) { return b.GetVectorTo(a); }

        public Point3d TransformBy(Matrix3d m)
        {
            return new Point3d(m[0, 0] * X + m[0, 1] * Y + m[0, 2] * Z + m[0, 3],
                               m[1, 0] * X + m[1, 1] * Y + m[1, 2] * Z + m[1, 3],
                               m[2, 0] * X + m[2, 1] * Y + m[2, 2] * Z + m[2, 3]);
        }

        public override string ToString() { return "(" + X + "," + Y + "," + Z + ")"; }
    }

    [Serializable]
    public struct Vector3d
    {
        public Vector3d(double x, double y, double z) { X = x; Y = y; Z = z; }

        public double X { get; private set; }
        public double Y { get; private set; }
        public double Z { get; private set; }

        public static Vector3d XAxis { get { return new Vector3d(1, 0, 0); } }
        public static Vector3d YAxis { get { return new Vector3d(0, 1, 0); } }
        public static Vector3d ZAxis { get { return new Vector3d(0, 0, 1); } }

        public double Length { get { return Math.Sqrt(X * X + Y * Y + Z * Z); } }

        public Vector3d GetNormal() { double l = Length; return new Vector3d(X / l, Y / l, Z / l); }

        public Vector3d RotateBy(double angle, Vector3d axis) { return TransformBy(Matrix3d.Rotation(angle, axis, Point3d.Origin)); }

        /// <summary>The angle of the vector's projection on the plane, counter-clockwise from the
        /// plane's X axis (0 to 2 pi).</summary>
        public double AngleOnPlane(Plane plane)
        {
            Vector3d x = plane.Normal.GetPerpendicularVector(), y = plane.Normal.CrossProduct(x);
            double a = Math.Atan2(DotProduct(y), DotProduct(x));
            return a < 0 ? a + 2 * Math.PI : a;
        }

        public static Vector3d operator *(double s, Vector3d v) { return new Vector3d(s * v.X, s * v.Y, s * v.Z); }

        public static Vector3d operator *(Vector3d v, double s) { return s * v; }

        public static Vector3d operator +(Vector3d a, Vector3d b) { return new Vector3d(a.X + b.X, a.Y + b.Y, a.Z + b.Z); }

        public static Vector3d operator -(Vector3d a, Vector3d b) { return new Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z); }

        public double DotProduct(Vector3d v) { return X * v.X + Y * v.Y + Z * v.Z; }

        public Vector3d CrossProduct(Vector3d v) { return new Vector3d(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X); }

        public double GetAngleTo(Vector3d v)
        {
            double c = DotProduct(v) / (Length * v.Length);
            return Math.Acos(Math.Max(-1.0, Math.Min(1.0, c)));
        }

        /// <summary>A unit vector perpendicular to this one, by the arbitrary axis rule: Z x this,
        /// or Y x this when this lies within 1/64 of the Z axis.</summary>
        public Vector3d GetPerpendicularVector()
        {
            Vector3d n = GetNormal();
            Vector3d axis = (Math.Abs(n.X) < 1.0 / 64 && Math.Abs(n.Y) < 1.0 / 64) ? YAxis : ZAxis;
            return axis.CrossProduct(n).GetNormal();
        }

        public Vector3d TransformBy(Matrix3d m)
        {
            return new Vector3d(m[0, 0] * X + m[0, 1] * Y + m[0, 2] * Z,
                                m[1, 0] * X + m[1, 1] * Y + m[1, 2] * Z,
                                m[2, 0] * X + m[2, 1] * Y + m[2, 2] * Z);
        }

        public override string ToString() { return "(" + X + "," + Y + "," + Z + ")"; }
    }

    /// <summary>A 4x4 matrix acting on column vectors; the last column holds the translation.</summary>
    [Serializable]
    public partial struct Matrix3d
    {
        private readonly double[] m;

        private Matrix3d(double[] values) { m = values; }

        public double this[int row, int column] { get { return m == null ? (row == column ? 1 : 0) : m[row * 4 + column]; } }

        public static Matrix3d Identity { get { return new Matrix3d(new double[] { 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1 }); } }

        public static Matrix3d Scaling(double scaleAll, Point3d center)
        {
            return new Matrix3d(new double[] {
                scaleAll, 0, 0, center.X * (1 - scaleAll),
                0, scaleAll, 0, center.Y * (1 - scaleAll),
                0, 0, scaleAll, center.Z * (1 - scaleAll),
                0, 0, 0, 1 });
        }

        public static Matrix3d Displacement(Vector3d v)
        {
            return new Matrix3d(new double[] { 1, 0, 0, v.X, 0, 1, 0, v.Y, 0, 0, 1, v.Z, 0, 0, 0, 1 });
        }

        /// <summary>Rotation by angle (radians, right-hand rule) about the axis through center.</summary>
        public static Matrix3d Rotation(double angle, Vector3d axis, Point3d center)
        {
            Vector3d u = axis.GetNormal();
            double c = Math.Cos(angle), s = Math.Sin(angle), t = 1 - c;
            double[] r = {
                c + u.X * u.X * t, u.X * u.Y * t - u.Z * s, u.X * u.Z * t + u.Y * s, 0,
                u.Y * u.X * t + u.Z * s, c + u.Y * u.Y * t, u.Y * u.Z * t - u.X * s, 0,
                u.Z * u.X * t - u.Y * s, u.Z * u.Y * t + u.X * s, c + u.Z * u.Z * t, 0,
                0, 0, 0, 1 };
            Matrix3d rotation = new Matrix3d(r);
            Point3d moved = center.TransformBy(rotation);
            return Displacement(moved.GetVectorTo(center)) * rotation;
        }

        /// <summary>The matrix whose columns are the given axes and origin.</summary>
        internal static Matrix3d FromAxes(Point3d origin, Vector3d xAxis, Vector3d yAxis, Vector3d zAxis)
        {
            return new Matrix3d(new double[] {
                xAxis.X, yAxis.X, zAxis.X, origin.X,
                xAxis.Y, yAxis.Y, zAxis.Y, origin.Y,
                xAxis.Z, yAxis.Z, zAxis.Z, origin.Z,
                0, 0, 0, 1 });
        }

        public static Matrix3d operator *(Matrix3d a, Matrix3d b)
        {
            double[] r = new double[16];
            for (int i = 0; i < 4; i++)
                for (int j = 0; j < 4; j++)
                    for (int k = 0; k < 4; k++)
                        r[i * 4 + j] += a[i, k] * b[k, j];
            return new Matrix3d(r);
        }
    }
}
