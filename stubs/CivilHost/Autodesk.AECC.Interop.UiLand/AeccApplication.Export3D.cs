// Stand-in for the civil add-on's COM automation application as the CAD program's
// GetInterfaceObject makes it (ProgId AeccXUiLand.AeccApplication), its version, and the name and
// folder of its document (a drawing never saved is in the Documents folder, as the CAD program's
// DWGPREFIX of a new drawing).
using System;
using System.Linq;
using System.Runtime.InteropServices;
using AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application;
using Document = Autodesk.AutoCAD.ApplicationServices.Document;

namespace Autodesk.AECC.Interop.UiLand
{
    [ProgId("AeccXUiLand.AeccApplication")]
    public partial class AeccApplication
    {
        public string Version { get { return typeof(AeccApplication).Assembly.GetName().Version.ToString(); } }
    }

    public partial class AeccDocument
    {
        private string FileName
        {
            get
            {
                string saved = base.Database.Filename;
                if (!string.IsNullOrEmpty(saved))
                    return saved;
                Document document = AcadApplication.DocumentManager.Cast<Document>().First(d => d.Database == base.Database);
                return System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), document.Name);
            }
        }

        public string Name { get { return System.IO.Path.GetFileName(FileName); } }

        public string Path { get { return System.IO.Path.GetDirectoryName(FileName); } }
    }
}
