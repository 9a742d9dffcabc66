/*
 * Declares the handler signature for events that pass a ResourceInfoEventArgs.
 */
namespace Autodesk.Gis.Map.MapPublish.UI
{
    public delegate void ResourceInfoEventHandler(object sender, ResourceInfoEventArgs e);
}
