// Stand-in for the CAD program's Autodesk.AutoCAD.ExceptionServices namespace, which the geometry
// converter (150) imports under an alias; none of its members is called.
namespace Autodesk.AutoCAD.ExceptionServices
{
    internal static class NamespaceMarker
    {
    }
}
