// Stand-in for the CAD program's document members the map data plug-ins call: the name a saved drawing
// takes, and making the document's drawing the working one again.
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public sealed partial class Document
    {
        internal void Rename(string name) { Name = name; }

        public void SetCurrentSession() { HostApplicationServices.WorkingDatabase = Database; }
    }
}
