// Stand-in for the CAD program's document (Autodesk.AutoCAD.ApplicationServices.Document) as 008's data
// grid uses it: the native document's address, one per document, which keys the grid's storage.
using System;
using System.Runtime.InteropServices;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public sealed partial class Document
    {
        private IntPtr unmanagedObject;

        public IntPtr UnmanagedObject
        {
            get
            {
                if (unmanagedObject == IntPtr.Zero)
                    unmanagedObject = GCHandle.ToIntPtr(GCHandle.Alloc(this, GCHandleType.Weak));
                return unmanagedObject;
            }
        }
    }
}
