namespace Autodesk.Gis.Map.Platform
{
    /// OnLayerCacheLoadingStarted event handler delegate.
    /// <summary>
    /// Represent the delegate of "LayerCacheLoadingStarted".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void LayerCacheLoadingStartedHandler(object sender, LayerCacheLoadingStartedEventArgs args);
}
