using Autodesk.Gis.Map.Platform.Internal;

namespace Autodesk.Gis.Map.Platform
{
    /// BulkCommandStarted event handler delegate.
    /// <summary>
    /// Represent the delegate of "BulkCommandStarted".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void BulkCommandStartedHandler(object sender, AcMapBulkCommandEventArgs args);
}
