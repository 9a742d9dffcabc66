// Stand-in for the CAD program's Autodesk.AutoCAD.DatabaseServices: the region and single-line
// text entities the geometry converter (150) names, and the polyline's memory trim it calls.
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    [Serializable]
    public class Region : Entity
    {
    }

    [Serializable]
    public partial class DBText : Entity
    {
    }

    public sealed partial class Polyline
    {
        /// <summary>Trims the vertex list's spare room.</summary>
        public void MinimizeMemory() { vertices.TrimExcess(); }
    }
}
