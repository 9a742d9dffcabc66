namespace Autodesk.Gis.Map.Platform
{
    /// OnFeatureDeleted event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureDeleted".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void FeatureDeletedHandler(object sender, AcMapFeatureEventArgs args);
}
