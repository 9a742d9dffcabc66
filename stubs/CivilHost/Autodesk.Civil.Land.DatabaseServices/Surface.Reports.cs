// Stand-in for the civil add-on's surface breaklines and description (TinSurface): a breakline is
// a named 3D line the surface keeps with its points.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.Civil.Land.DatabaseServices
{
    [Serializable]
    public sealed class SurfaceBreakline
    {
        internal SurfaceBreakline(string name, IEnumerable<Point3d> vertices) { Name = name; Vertices = vertices.ToList(); }

        public string Name { get; private set; }
        public IList<Point3d> Vertices { get; private set; }
    }

    public sealed partial class TinSurface
    {
        private readonly List<SurfaceBreakline> breaklines = new List<SurfaceBreakline>();

        public string Description { get; set; } = "";

        internal IEnumerable<Point3d> Vertices { get { return points; } }

        public IList<SurfaceBreakline> Breaklines { get { return breaklines.AsReadOnly(); } }

        public void AddBreakline(string name, IEnumerable<Point3d> vertices) { breaklines.Add(new SurfaceBreakline(name, vertices)); }
    }
}
