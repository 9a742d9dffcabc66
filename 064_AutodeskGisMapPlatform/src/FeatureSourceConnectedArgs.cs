namespace Autodesk.Gis.Map.Platform
{
    /// OnFeatureSourceConnected event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureSourceConnected".
    /// </summary>
    /// <param name="resource">Event argument</param>
    public delegate void FeatureSourceConnectedHandler(object sender, AcMapResourceEventArgs resource);
}
