using System;
using System.Collections.Generic;

namespace Renritor.Graphic
{
    /// <summary>Base of the product's geometries.</summary>
    [Serializable]
    public abstract partial class Geometry
    {
    }

    /// <summary>How the line runs from a point to the next: straight, through an arc's middle point, or ending an arc.</summary>
    public enum Interpretations
    {
        Line,
        Arc,
        End,
        Straight,
        ArcBegin,
        CircularArc
    }

    /// <summary>A vertex of a line string.</summary>
    [Serializable]
    public partial class LinePoint
    {
        public LinePoint(double x, double y)
            : this(x, y, Interpretations.Line)
        {
        }

        public LinePoint(double x, double y, Interpretations interpretation)
        {
            X = x;
            Y = y;
            Interpretation = interpretation;
        }

        public LinePoint(double x, double y, double z)
            : this(x, y)
        {
            Z = z;
        }

        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }
        public Interpretations Interpretation { get; set; }

        public override string ToString()
        {
            return X + " " + Y + " " + Z + " " + Interpretation;
        }
    }

    /// <summary>A line of vertices; arc middle points are marked by their interpretation.</summary>
    [Serializable]
    public partial class LineString : Geometry
    {
        private readonly List<LinePoint> points = new List<LinePoint>();

        public LineString()
        {
        }

        public int Count
        {
            get { return points.Count; }
        }

        public LinePoint this[int index]
        {
            get { return points[index]; }
        }

        public void Add(LinePoint point)
        {
            points.Add(point);
        }

        public LinePoint GetVertexAt(int index)
        {
            return points[index];
        }
    }

    /// <summary>A closed line string (its ring).</summary>
    [Serializable]
    public partial class Polygon : LineString
    {
        public Polygon()
        {
        }

        /// <summary>A polygon over the vertices of the line string.</summary>
        public Polygon(LineString ring)
        {
            for (int i = 0; i < ring.Count; i++)
                Add(ring[i]);
        }

        /// <summary>A polygon over the points.</summary>
        public Polygon(IEnumerable<LinePoint> ring)
        {
            foreach (LinePoint point in ring)
                Add(point);
        }

        /// <summary>The smallest box round the vertices.</summary>
        public BoundingCube Bounds
        {
            get
            {
                BoundingCube box = new BoundingCube { MinX = double.MaxValue, MinY = double.MaxValue, MaxX = double.MinValue, MaxY = double.MinValue };
                for (int i = 0; i < Count; i++)
                {
                    box.MinX = Math.Min(box.MinX, this[i].X);
                    box.MinY = Math.Min(box.MinY, this[i].Y);
                    box.MaxX = Math.Max(box.MaxX, this[i].X);
                    box.MaxY = Math.Max(box.MaxY, this[i].Y);
                }
                return box;
            }
        }
    }

    /// <summary>An axis-aligned box.</summary>
    [Serializable]
    public partial class BoundingCube
    {
        public double MinX { get; set; }
        public double MinY { get; set; }
        public double MaxX { get; set; }
        public double MaxY { get; set; }
    }
}
