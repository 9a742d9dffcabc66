// Namespaces the files import whose members are not here and not used by them:
// declared so that the imports resolve.
namespace Autodesk.Gis.Map.DisplayManagement { }
namespace Autodesk.Gis.Map.DisplayManagement.Constants { }
namespace Autodesk.Gis.Map.Observers { }
namespace Autodesk.Gis.Map.Arch { }
namespace Autodesk.Gis.Map.Constants { }
namespace OSGeo.FDO.Expressions { }
