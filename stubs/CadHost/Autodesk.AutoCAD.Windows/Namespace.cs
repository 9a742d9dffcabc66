// Stand-in for the CAD program's Autodesk.AutoCAD.Windows namespace (its palettes and dialogs).
// Part 020 imports it without calling into it; add here the types a joined part calls.
namespace Autodesk.AutoCAD.Windows
{
    internal static class NamespaceMarker { }
}
