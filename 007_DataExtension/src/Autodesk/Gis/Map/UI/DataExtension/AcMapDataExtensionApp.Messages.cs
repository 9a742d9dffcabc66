using Autodesk.AutoCAD.ApplicationServices;

namespace Autodesk.Gis.Map.UI.DataExtension
{
    public partial class AcMapDataExtensionApp
    {
        /// <summary>Writes the message on the active document's command line.</summary>
        private static void WriteMessage(string message)
        {
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(message);
        }
    }
}
