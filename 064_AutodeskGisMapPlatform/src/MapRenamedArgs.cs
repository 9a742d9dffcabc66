namespace Autodesk.Gis.Map.Platform
{
    /// OnMapRenamed event handler delegate.
    /// <summary>
    /// Represent the delegate of "MapRenamed".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void MapRenamedHandler(object sender, AcMapMapChangeEventArgs args);
}
