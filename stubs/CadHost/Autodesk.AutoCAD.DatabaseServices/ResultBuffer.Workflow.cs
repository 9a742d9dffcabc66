// Stand-in for the CAD program's result buffers: the native resbuf chain 066's RunAutoCADCommand hands
// to the native acedCmd. The console host keeps result buffers as managed values only.
using System;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class ResultBuffer
    {
        public IntPtr UnmanagedObject { get { return IntPtr.Zero; } }
    }
}
