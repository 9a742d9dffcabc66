// Namespaces the dialogs import and never use; declared empty so the imports resolve.
namespace Autodesk.Map.Metadata.FGDC.Custom.Schema { }
namespace Autodesk.Gis.Map.UI.Components { }
namespace Autodesk.Gis.Map.UI { }
