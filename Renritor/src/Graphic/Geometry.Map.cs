/*
 * Gives geometries their bounding boxes and lets a line string be walked vertex by vertex. The
 * base Bounds answers null, while Point and LineString build boxes from BoundingCube's four-value
 * constructor, and LineString widens its box with UpdateBounds. A box made with the empty
 * constructor starts inverted, so the first UpdateBounds sets its whole extent. Coordinate stands
 * apart and measures the straight distance between two positions.
 */
using System;
using System.Collections;
using System.Collections.Generic;

namespace Renritor.Graphic
{
    /// <summary>The box round a geometry, as the map zooms to it.</summary>
    public abstract partial class Geometry
    {
        public virtual BoundingCube Bounds
        {
            // Null means no extent; UpdateBounds ignores a null argument, so widening a box by
            // such a geometry leaves the box unchanged.
            get { return null; }
        }
    }

    public partial class Point
    {
        public override BoundingCube Bounds
        {
            // A point's box has zero width and height: (3, 4) gives MinX = MaxX = 3 and MinY =
            // MaxY = 4.
            get { return new BoundingCube(X, Y, X, Y); }
        }
    }

    public partial class LineString : IEnumerable<LinePoint>
    {
        public LinePoint StartPoint
        {
            // Needs at least one vertex; on an empty line the list indexer throws
            // ArgumentOutOfRangeException, and EndPoint would ask for index -1.
            get { return this[0]; }
        }

        public LinePoint EndPoint
        {
            get { return this[Count - 1]; }
        }

        /// <summary>The smallest box round the vertices; null without any.</summary>
        public override BoundingCube Bounds
        {
            get
            {
                if (Count == 0)
                    return null;
                // Seeds the box from the first vertex, then widens it by each later vertex as a
                // zero-size box: vertices (2,5), (0,7), (4,6) give MinX 0, MinY 5, MaxX 4, MaxY 7.
                BoundingCube box = new BoundingCube(this[0].X, this[0].Y, this[0].X, this[0].Y);
                for (int i = 1; i < Count; i++)
                    box.UpdateBounds(new BoundingCube(this[i].X, this[i].Y, this[i].X, this[i].Y));
                return box;
            }
        }

        public IEnumerator<LinePoint> GetEnumerator()
        {
            // Walks by index and reads Count on every pass, so vertices added during the loop are
            // also visited.
            for (int i = 0; i < Count; i++)
                yield return this[i];
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    public partial class BoundingCube
    {
        /// <summary>An empty box: the first box it is widened by becomes its extent.</summary>
        public BoundingCube()
        {
            // Any real value is below MaxValue and above MinValue, so the first UpdateBounds
            // replaces all four values: widening by (1,2,3,4) gives exactly that box.
            MinX = MinY = double.MaxValue;
            MaxX = MaxY = double.MinValue;
        }

        public BoundingCube(double minX, double minY, double maxX, double maxY)
        {
            MinX = minX;
            MinY = minY;
            MaxX = maxX;
            MaxY = maxY;
        }

        /// <summary>Widens the box to hold the other one (nothing for null).</summary>
        public void UpdateBounds(BoundingCube other)
        {
            if (other == null)
                return;
            MinX = Math.Min(MinX, other.MinX);
            MinY = Math.Min(MinY, other.MinY);
            MaxX = Math.Max(MaxX, other.MaxX);
            MaxY = Math.Max(MaxY, other.MaxY);
        }

        public Point CenterPoint
        {
            get { return new Point((MinX + MaxX) / 2, (MinY + MaxY) / 2); }
        }
    }

    /// <summary>A position in the plane, as distances are measured between two.</summary>
    public class Coordinate
    {
        public Coordinate(double x, double y)
        {
            X = x;
            Y = y;
        }

        public double X { get; private set; }
        public double Y { get; private set; }

        public double CalculateDistance(Coordinate other)
        {
            // other must not be null. From (0,0) to (3,4): dx = 3, dy = 4, and the square root of
            // 25 gives 5.
            double dx = other.X - X, dy = other.Y - Y;
            return Math.Sqrt(dx * dx + dy * dy);
        }
    }

    /// <summary>Several points.</summary>
    [Serializable]
    public class MultiPoint : MultiGeometry<Point>
    {
    }
}
