namespace Autodesk.Gis.Map.Platform
{
    /// OnResourceToBeAdded event handler delegate.
    /// <summary>
    /// Represent the delegate of "ResourceToBeAdded".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void ResourceToBeAddedHandler(object sender, AcMapResourceEventArgs args);
}
