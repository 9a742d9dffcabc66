// Stand-in for the CAD program's drawing database: the name of the file a drawing was opened from
// (called by the map platform utilities, 135, for a drawing not saved under a name of its own).
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class Database
    {
        /// <summary>The file the drawing was read from, kept when it is saved under another name; empty for a new drawing.</summary>
        public string OriginalFileName { get { return file == null ? "" : file.Name; } }
    }
}
