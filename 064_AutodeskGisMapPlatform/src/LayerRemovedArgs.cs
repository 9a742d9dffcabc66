namespace Autodesk.Gis.Map.Platform
{
    /// OnLayerRemoved event handler delegate.
    /// <summary>
    /// Represent the delegate of "LayerRemoved".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void LayerRemovedHandler(object sender, AcMapMappingEventArgs args);
}
