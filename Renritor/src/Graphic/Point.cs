/*
 * A position with X, Y and Z; Z stays 0 unless the three-value constructor sets it, and the empty
 * constructor leaves all three values at 0.
 */
using System;

namespace Renritor.Graphic
{
    /// <summary>A single position.</summary>
    [Serializable]
    public partial class Point : Geometry
    {
        public Point()
        {
        }

        public Point(double x, double y)
        {
            X = x;
            Y = y;
        }

        public Point(double x, double y, double z)
            : this(x, y)
        {
            Z = z;
        }

        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }
    }
}
