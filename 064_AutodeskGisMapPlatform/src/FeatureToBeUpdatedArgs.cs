namespace Autodesk.Gis.Map.Platform
{
    /// OnFeatureToBeUpdated event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureToBeUpdated".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void FeatureToBeUpdatedHandler(object sender, AcMapFeatureToBeEventArgs args);
}
