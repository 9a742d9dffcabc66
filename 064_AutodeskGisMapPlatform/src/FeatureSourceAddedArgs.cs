namespace Autodesk.Gis.Map.Platform
{
    /// OnFeatureSourceAdded event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureSourceAdded".
    /// </summary>
    /// <param name="resource">Event argument</param>
    public delegate void FeatureSourceAddedHandler(object sender, AcMapResourceEventArgs resource);
}
