// Namespaces the part's files import without using a member of them (the add-on's extension data,
// core and connection libraries, and the native data-extension wrapper): declared so the imports resolve.
namespace Autodesk.Gis.Map.ExtensionData { }
namespace Autodesk.Gis.Map.Core { }
namespace Autodesk.Gis.GeoSpatialPlatform.Connection { }
namespace Autodesk.Gis.Map.DataExtension.ArxWrapper { }
