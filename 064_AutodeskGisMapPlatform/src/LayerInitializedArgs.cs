namespace Autodesk.Gis.Map.Platform
{
    /// OnLayerInitilized event handler delegate.
    /// <summary>
    /// Represent the delegate of "LayerInitilized".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void LayerInitializedHandler(object sender, AcMapMappingEventArgs args);
}
