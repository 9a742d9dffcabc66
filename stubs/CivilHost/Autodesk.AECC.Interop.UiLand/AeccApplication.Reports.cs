// Stand-in for the civil add-on's COM document name as its reports read it through the document's
// interface (Autodesk.AECC.Interop.UiLand IAeccDocument.Name); AeccDocument.Name is in
// AeccApplication.Export3D.cs.

namespace Autodesk.AECC.Interop.UiLand
{
    public partial interface IAeccDocument
    {
        string Name { get; }
    }
}
