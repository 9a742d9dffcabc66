namespace Autodesk.Gis.Map.Platform
{
    /// OnLayerCacheLoadingEnded event handler delegate.
    /// <summary>
    /// Represent the delegate of "LayerCacheLoadingEnded".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void LayerCacheLoadingEndedHandler(object sender, LayerCacheLoadingEndedEventArgs args);
}
