namespace Autodesk.Gis.Map.Platform
{
    /// FeatureInstanceRemoved event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureInstanceRemoved".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void FeatureInstanceRemovedHandler(object sender, FeatureInstanceRemovedEventArgs args);
}
