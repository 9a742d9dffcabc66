namespace Autodesk.Gis.Map.Platform
{
    /// OnMapBecameCurrent event handler delegate.
    /// <summary>
    /// Represent the delegate of "MapBecameCurrent".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void MapBecameCurrentHandler(object sender, AcMapMapChangeEventArgs args);
}
