/*
 * Callback taking a help file name and a string id.
 */
namespace Autodesk.Gis.Map.Workflow.Services
{
    public delegate void OnInputEditorHelp(string helpFileName, string id);
}
