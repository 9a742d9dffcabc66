namespace Autodesk.Gis.Map.Platform
{
    /// OnFeatureDeleteCancelled event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureDeleteCancelled".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void FeatureDeleteCancelledHandler(object sender, AcMapFeatureEventArgs args);
}
