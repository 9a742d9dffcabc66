namespace Autodesk.Gis.Map.Platform
{
    /// OnGroupModified event handler delegate.
    /// <summary>
    /// Represent the delegate of "GroupModified".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void GroupModifiedHandler(object sender, AcMapMappingEventArgs args);
}
