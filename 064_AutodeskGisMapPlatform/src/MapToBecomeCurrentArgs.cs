namespace Autodesk.Gis.Map.Platform
{
    /// OnMapToBecomeCurrent event handler delegate.
    /// <summary>
    /// Represent the delegate of "MapToBecomeCurrent".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void MapToBecomeCurrentHandler(object sender, AcMapMapChangeEventArgs args);
}
