// Stand-in for the civil add-on's surface engine: the triangles of the triangulation.
using System.Collections.Generic;
using System.Linq;

namespace CivilHost
{
    internal sealed partial class Tin
    {
        /// <summary>Each triangle's three corners as x, y, z, one after the other.</summary>
        public double[] TriangleCoordinates()
        {
            return triangles.SelectMany(t => t).SelectMany(i => new[] { points[i].X, points[i].Y, points[i].Z }).ToArray();
        }
    }
}
