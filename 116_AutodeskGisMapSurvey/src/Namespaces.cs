// Namespaces the files import and never use.
namespace ACSMCOMP160 { }
namespace Autodesk.Gis.Map.Constants { }
namespace Autodesk.Gis.Map.Settings { }
namespace Autodesk.Gis.Map.Utilities { }
namespace Autodesk.Gis.Map.Survey.ImportExport.LandXmlSubIo { }
namespace Autodesk.Gis.Map.Survey.ImportExport.SharedModels { }
namespace Autodesk.Gis.Map.Survey.ObjSettingsMgd { }
namespace Autodesk.Gis.Map.Survey.PropertyDefinition { }
namespace Autodesk.Gis.Map.Survey.Resource { }
namespace Autodesk.Gis.Map.Survey.Resource.UIString { }
namespace Autodesk.Gis.Map.Survey.UI.Forms { }
namespace Autodesk.Gis.Map.Survey.UI.Properties { }
namespace Autodesk.Gis.Map.Survey.UI.Resources { }
namespace Autodesk.Gis.Map.Survey.UtilityServices { }
