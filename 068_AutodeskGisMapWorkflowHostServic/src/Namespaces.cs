// A namespace the files import whose members are not here and not used by them:
// declared so that the import resolves.
namespace Autodesk.Gis.Map.Workflow.Designer.Common { }
