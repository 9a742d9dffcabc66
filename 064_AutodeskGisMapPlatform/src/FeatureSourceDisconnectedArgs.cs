namespace Autodesk.Gis.Map.Platform
{
    /// OnFeatureSourceDisconnected event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureSourceDisconnected".
    /// </summary>
    /// <param name="resource">Event argument</param>
    public delegate void FeatureSourceDisconnectedHandler(object sender, AcMapResourceEventArgs resource);
}
