namespace Autodesk.Gis.Map.Platform
{
    /// FeatureInstanceAdded event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureInstanceAdded".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void FeatureInstanceAddedHandler(object sender, FeatureInstanceAddedEventArgs args);
}
