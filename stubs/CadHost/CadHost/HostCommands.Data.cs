// Stand-in for the CAD program's SAVEAS command: the active drawing is written to the file named on the
// next line and takes that file's name, as the map data plug-ins that work beside the drawing need.
using System.IO;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;

namespace CadHost
{
    internal partial class HostCommands
    {
        [CommandMethod("CADHOST", "SAVEAS", CommandFlags.Modal)]
        public void SaveAs()
        {
            Document document = Application.DocumentManager.MdiActiveDocument;
            PromptResult result = document.Editor.GetString("File name: ");
            if (result.Status != PromptStatus.OK)
                return;
            document.Database.SaveAs(result.StringResult, DwgVersion.Current);
            document.Rename(Path.GetFileName(result.StringResult));
        }
    }
}
