// Stand-in for the CAD program's model and paper space state (Database.TileMode, the paper space
// viewport, the editor's current viewport): the console host shows model space only and has no
// layouts or viewports.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class Database
    {
        public bool TileMode { get; set; } = true;

        public ObjectId PaperSpaceVportId { get { return ObjectId.Null; } }
    }
}

namespace Autodesk.AutoCAD.EditorInput
{
    public sealed partial class Editor
    {
        public DatabaseServices.ObjectId CurrentViewportObjectId { get { return DatabaseServices.ObjectId.Null; } }
    }
}
