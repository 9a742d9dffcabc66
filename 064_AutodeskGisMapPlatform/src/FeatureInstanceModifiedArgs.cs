namespace Autodesk.Gis.Map.Platform
{
    /// FeatureInstanceModified event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureInstanceModified".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void FeatureInstanceModifiedHandler(object sender, FeatureInstanceModifiedEventArgs args);
}
