// Namespaces the files import whose members are not here and not used by them:
// declared so that the imports resolve.
namespace Autodesk.Gis.Map.Workflow.Services.Resources { }
namespace Autodesk.Gis.Map.Workflow.Services.UI { }
namespace Autodesk.Gis.Map.Workflow.Profile { }
namespace Autodesk.Gis.Map.Workflow.Activities { }
namespace Autodesk.Gis.Map.Workflow.ConfigRuleExport { }
namespace Autodesk.Gis.Map.Workflow.ComponentModel.Design { }
