namespace Autodesk.Gis.Map.Platform
{
    /// OnGroupRemoved event handler delegate.
    /// <summary>
    /// Represent the delegate of "GroupRemoved".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void GroupRemovedHandler(object sender, AcMapMappingEventArgs args);
}
