namespace Autodesk.Gis.Map.Platform
{
    /// OnMapRemoved event handler delegate.
    /// <summary>
    /// Represent the delegate of "MapRemoved".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void MapRemovedHandler(object sender, AcMapMappingEventArgs args);
}
