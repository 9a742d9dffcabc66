namespace Autodesk.Gis.Map.Platform
{
    /// OnFeatureInsertCancelled event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureInsertCancelled".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void FeatureInsertCancelledHandler(object sender, AcMapFeatureEventArgs args);
}
