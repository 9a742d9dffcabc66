namespace Autodesk.Gis.Map.Platform
{
    /// OnFeatureSourceRemoved event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureSourceRemoved".
    /// </summary>
    /// <param name="resource">Event argument</param>
    public delegate void FeatureSourceRemovedHandler(object sender, AcMapResourceEventArgs resource);
}
