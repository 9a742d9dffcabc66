using Autodesk.Gis.Map.Platform.Internal;

namespace Autodesk.Gis.Map.Platform
{
    /// BulkFeaturesToBeErased event handler delegate.
    /// <summary>
    /// Represent the delegate of "BulkFeaturesToBeErased".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void BulkFeaturesToBeErasedHandler(object sender, AcMapBulkFeaturesToBeErasedEventArgs args);
}
