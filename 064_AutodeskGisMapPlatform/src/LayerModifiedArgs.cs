namespace Autodesk.Gis.Map.Platform
{
    /// OnLayerModified event handler delegate.
    /// <summary>
    /// Represent the delegate of "LayerModified".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void LayerModifiedHandler(object sender, AcMapMappingEventArgs args);
}
