// Stand-in for the CAD program's layers: whether a layer is frozen or locked.
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class LayerTableRecord
    {
        public bool IsFrozen { get; set; }
        public bool IsLocked { get; set; }
    }
}
