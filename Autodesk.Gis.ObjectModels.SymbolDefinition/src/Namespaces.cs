// Namespaces of the symbol definition library that the style editor imports without using any of
// their types: declared (each by an empty internal class) so that the imports resolve.
namespace Autodesk.Gis.ObjectModels.SymbolDefinition.Visitors { internal static class NamespaceMarker { } }
namespace Autodesk.Gis.ObjectModels.SymbolDefinition.GeometryNodes { internal static class NamespaceMarker { } }
namespace Autodesk.Gis.ObjectModels.SymbolDefinition.Applications { internal static class NamespaceMarker { } }
