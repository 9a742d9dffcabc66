namespace Autodesk.Gis.Map.Platform
{
    /// FeatureInstanceToBeModified event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureInstanceToBeModified".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void FeatureInstanceToBeModifiedHandler(object sender, FeatureInstanceToBeModifiedEventArgs args);
}
