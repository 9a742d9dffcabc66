// Stand-in for the map server authoring studio's internal controls library (Autodesk.MapGuide.Studio.Internal.Controls),
// which the style editor imports without using a type of it: declared so that the import resolves.
namespace Autodesk.MapGuide.Studio.Internal.Controls
{
    internal static class NamespaceMarker
    {
    }
}
