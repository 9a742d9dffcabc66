namespace Autodesk.Gis.Map.Platform
{
    /// OnResourceRemovalCancelled event handler delegate.
    /// <summary>
    /// Represent the delegate of "ResourceRemovalCancelled".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void ResourceRemovalCancelledHandler(object sender, AcMapResourceEventArgs args);
}
