namespace Autodesk.Gis.Map.Platform
{
    /// OnMapAdded event handler delegate.
    /// <summary>
    /// Represent the delegate of "MapAdded".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void MapAddedHandler(object sender, AcMapMappingEventArgs args);
}
