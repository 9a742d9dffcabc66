namespace Autodesk.Gis.Map.Platform
{
    /// OnFeatureUpdated event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureUpdated".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void FeatureUpdatedHandler(object sender, AcMapFeatureEventArgs args);
}
