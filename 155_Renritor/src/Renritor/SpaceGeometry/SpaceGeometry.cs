using Renritor.Graphic;

namespace Renritor.SpaceGeometry
{
    /// <summary>A point in space.</summary>
    public struct Point3D
    {
        public Point3D(double x, double y, double z)
            : this()
        {
            X = x;
            Y = y;
            Z = z;
        }

        public double X { get; private set; }
        public double Y { get; private set; }
        public double Z { get; private set; }
    }

    /// <summary>A vector in space, from one point to another.</summary>
    public struct Vector3D
    {
        public Vector3D(Point3D from, Point3D to)
            : this()
        {
            X = to.X - from.X;
            Y = to.Y - from.Y;
            Z = to.Z - from.Z;
        }

        public double X { get; private set; }
        public double Y { get; private set; }
        public double Z { get; private set; }
    }

    public static class GraphicExtensions
    {
        /// <summary>The line point as a point in space.</summary>
        public static Point3D ToPoint3D(this LinePoint point)
        {
            return new Point3D(point.X, point.Y, double.IsNaN(point.Z) ? 0.0 : point.Z);
        }
    }
}
