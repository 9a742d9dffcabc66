// Stand-in for the CAD program's point monitor: the point computed for the cursor, when there is one.
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.EditorInput
{
    public sealed partial class InputPointContext
    {
        public bool PointComputed { get; internal set; }
        public Point3d ComputedPoint { get; internal set; }
    }
}
