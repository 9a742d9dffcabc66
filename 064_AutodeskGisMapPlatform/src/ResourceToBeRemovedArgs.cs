namespace Autodesk.Gis.Map.Platform
{
    /// OnResourceToBeRemoved event handler delegate.
    /// <summary>
    /// Represent the delegate of "ResourceToBeRemoved".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void ResourceToBeRemovedHandler(object sender, AcMapResourceEventArgs args);
}
