// Stand-in for the CAD program's COM automation application: its active document, through which 066's
// InvokeAutoCADCommand sends commands (null with no drawing open).
namespace Autodesk.AutoCAD.Interop
{
    public partial class QuadatorApplication
    {
        public QuadatorDocument ActiveDocument
        {
            get { return ApplicationServices.Application.DocumentManager.MdiActiveDocument == null ? null : new QuadatorDocument(); }
        }
    }
}
