namespace Autodesk.Gis.Map.Platform
{
    /// OnLayerAdded event handler delegate.
    /// <summary>
    /// Represent the delegate of "LayerAdded".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void LayerAddedHandler(object sender, AcMapMappingEventArgs args);
}
