// Stand-in for the CAD program's per-document user data (Document.UserData), where add-ons keep
// their objects for a drawing.
using System.Collections;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public sealed partial class Document
    {
        private readonly Hashtable userData = new Hashtable();

        public Hashtable UserData { get { return userData; } }
    }
}
