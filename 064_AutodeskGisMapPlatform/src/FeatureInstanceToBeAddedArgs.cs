namespace Autodesk.Gis.Map.Platform
{
    /// FeatureInstanceToBeAdded event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureInstanceToBeAdded".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void FeatureInstanceToBeAddedHandler(object sender, FeatureInstanceToBeAddedEventArgs args);
}
