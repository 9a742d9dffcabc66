// Stand-in for the CAD program's document members that send text to its command line
// (Autodesk.AutoCAD.ApplicationServices.Document: CommandInProgress, SendStringToExecute and its
// COM automation document).
namespace Autodesk.AutoCAD.ApplicationServices
{
    public sealed partial class Document
    {
        /// <summary>The name of the command running in the document; empty when none.</summary>
        public string CommandInProgress { get { return CadHost.Host.CommandInProgress; } }

        public object QuadatorDocument { get { return new Interop.QuadatorDocument(Database); } }

        /// <summary>Queues the text on the command line; it runs once the current command ends.</summary>
        public void SendStringToExecute(string command, bool activate, bool wrapUpInactiveDoc, bool echoCommand)
        {
            Interop.QuadatorDocument.Send(command);
        }
    }
}
