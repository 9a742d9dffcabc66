// Stand-in for the CAD program's drawing member the map data plug-ins call: the file the drawing was
// opened from or saved to.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class Database
    {
        public string OriginalFileName { get { return Filename; } }
    }
}
