// Stand-in for the civil add-on's COM document name (Autodesk.AECC.Interop.UiLand AeccDocument.Name):
// the name of the CAD program's document that holds the drawing.
using AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application;

namespace Autodesk.AECC.Interop.UiLand
{
    public partial interface IAeccDocument
    {
        string Name { get; }
    }

    public partial class AeccDocument
    {
        public string Name
        {
            get
            {
                Autodesk.AutoCAD.ApplicationServices.Document document = AcadApplication.DocumentManager.MdiActiveDocument;
                return document != null && document.Database == base.Database ? document.Name : "";
            }
        }
    }
}
