// Stand-in for the CAD program's OPEN command: the drawing named on the next line (one the stand-in saved)
// becomes the active document, named by its full path, as the map catalog viewer's export (058) needs.
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;

namespace CadHost
{
    internal partial class HostCommands
    {
        [CommandMethod("CADHOST", "OPEN", CommandFlags.Modal)]
        public void Open()
        {
            PromptResult result = Application.DocumentManager.MdiActiveDocument.Editor.GetString("File name: ");
            if (result.Status != PromptStatus.OK)
                return;
            Application.DocumentManager.Open(result.StringResult, false);
        }
    }
}
