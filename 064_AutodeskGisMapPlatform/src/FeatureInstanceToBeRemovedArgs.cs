namespace Autodesk.Gis.Map.Platform
{
    /// FeatureInstanceToBeRemoved event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureInstanceToBeRemoved".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void FeatureInstanceToBeRemovedHandler(object sender, FeatureInstanceToBeRemovedEventArgs args);
}
