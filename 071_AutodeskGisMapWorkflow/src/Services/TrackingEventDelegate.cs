/*
 * Handler signature taking a sender and TrackingEventArgs.
 */
namespace Autodesk.Gis.Map.Workflow.Services
{
    public delegate void TrackingEventDelegate(object sender, TrackingEventArgs e);
}
