// Namespaces the files import and never use.
namespace Autodesk.Gis.Map.GISApplication { }
namespace Autodesk.Gis.Map.Utilities { }
namespace Autodesk.Gis.Map.Survey.Utils { }
namespace OSGeo.FDO.Runtime { }
