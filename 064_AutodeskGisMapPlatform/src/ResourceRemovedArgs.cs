namespace Autodesk.Gis.Map.Platform
{
    /// OnResourceRemoved event handler delegate.
    /// <summary>
    /// Represent the delegate of "ResourceRemoved".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void ResourceRemovedHandler(object sender, AcMapResourceEventArgs args);
}
