// Stand-in for the CAD program's layouts and viewports as the plot API uses them: the paper space
// viewport entity, the layout manager and a layout's viewports, and the object events of a database.
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Autodesk.AutoCAD.DatabaseServices
{
    /// <summary>A window of a layout onto model space.</summary>
    [Serializable]
    public sealed partial class Viewport : Entity
    {
    }

    public sealed partial class LayoutManager
    {
    }

    public class ObjectEventArgs : EventArgs
    {
    }
}
