using Autodesk.Gis.Map.Platform.Internal;

namespace Autodesk.Gis.Map.Platform
{
    /// OnBulkCommandEndedorCancelled event handler delegate.
    /// <summary>
    /// Represent the delegate of "BulkCommandEndedorCancelled".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void BulkCommandEndedOrCancelledHandler(object sender, AcMapBulkCommandEventArgs args);
}
