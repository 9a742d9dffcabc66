// Stand-in for the CAD program: the members the map workflow's RunAutoCADCommand and
// InvokeAutoCADCommand activities (066) call: a new drawing from a template, and the COM document's
// SendCommand as its automation interface gives it.
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public sealed partial class DocumentCollection
    {
        /// <summary>A new drawing, made the active document. The stand-in has no template
        /// drawings: each new drawing starts as the default drawing, named DrawingN.dwg.</summary>
        public Document Add(string templateFileName)
        {
            Database database = new Database(true, false);
            Document document = new Document(database, "Drawing" + (documents.Count + 1) + ".dwg");
            documents.Add(document);
            MdiActiveDocument = document;
            HostApplicationServices.WorkingDatabase = database;
            if (DocumentCreated != null)
                DocumentCreated(this, new DocumentCollectionEventArgs(document));
            return document;
        }
    }
}

namespace Autodesk.AutoCAD.Interop
{
    public partial interface IQuadatorDocument
    {
        void SendCommand(string command);
    }
}
