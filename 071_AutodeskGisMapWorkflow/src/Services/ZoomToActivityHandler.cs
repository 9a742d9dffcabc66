/*
 * Handler signature passing a sender and a qualifiedName string.
 */
namespace Autodesk.Gis.Map.Workflow.Services
{
    public delegate void ZoomToActivityHandler(object sender, string qualifiedName);
}
