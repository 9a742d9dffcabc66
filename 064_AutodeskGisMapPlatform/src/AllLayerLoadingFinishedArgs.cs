namespace Autodesk.Gis.Map.Platform
{
    /// OnAllLayerLoadingFinished event handler delegate.
    /// <summary>
    /// Represent the delegate of "OnAllLayerLoadingFinished".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void AllLayerLoadingFinishedHandler(object sender, AllLayerLoadingFinishedEventArgs args);
}
