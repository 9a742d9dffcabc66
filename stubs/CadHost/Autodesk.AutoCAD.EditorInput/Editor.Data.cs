// Stand-in for the CAD program's editor members the map data plug-ins call: its document and the
// working drawing.
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.AutoCAD.EditorInput
{
    public sealed partial class Editor
    {
        public Document Document { get { return document; } }

        public Database WorkingDatabase { get { return HostApplicationServices.WorkingDatabase; } }
    }
}

