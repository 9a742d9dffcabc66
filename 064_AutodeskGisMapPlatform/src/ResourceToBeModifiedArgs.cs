namespace Autodesk.Gis.Map.Platform
{
    /// OnResourceToBeModified event handler delegate.
    /// <summary>
    /// Represent the delegate of "ResourceToBeModified".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void ResourceToBeModifiedHandler(object sender, AcMapResourceEventArgs args);
}
