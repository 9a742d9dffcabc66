namespace Autodesk.Gis.Map.Platform
{
    /// OnFeatureUpdateCancelled event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureUpdateCancelled".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void FeatureUpdateCancelledHandler(object sender, AcMapFeatureEventArgs args);
}
