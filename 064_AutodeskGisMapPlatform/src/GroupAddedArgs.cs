namespace Autodesk.Gis.Map.Platform
{
    /// OnGroupAdded event handler delegate.
    /// <summary>
    /// Represent the delegate of "GroupAdded".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void GroupAddedHandler(object sender, AcMapMappingEventArgs args);
}
