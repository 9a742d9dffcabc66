// Namespaces the command imports whose members are not here and not used by it:
// declared so that the imports resolve.
namespace Autodesk.Gis.UI.CoordinateSystem.Controls { }
namespace Autodesk.Gis.UI.CoordinateSystem.ViewModel { }
