// Stand-in for the CAD program's layer records (Autodesk.AutoCAD.DatabaseServices.LayerTableRecord):
// the description the Layer Manager lists, and the handle native modules take.
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class LayerTableRecord
    {
        public string Description { get; set; }

        /// <summary>The stand-in has no native objects: the pointer is the record's id.</summary>
        public IntPtr UnmanagedObject { get { return ObjectId.OldIdPtr; } }
    }
}
