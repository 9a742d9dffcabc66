namespace Autodesk.Gis.Map.Platform
{
    /// OnFeatureToBeDeleted event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureToBeDeleted".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void FeatureToBeDeletedHandler(object sender, AcMapFeatureToBeEventArgs args);
}
