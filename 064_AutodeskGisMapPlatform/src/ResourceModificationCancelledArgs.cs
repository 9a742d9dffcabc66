namespace Autodesk.Gis.Map.Platform
{
    /// OnResourceModificationCancelled event handler delegate.
    /// <summary>
    /// Represent the delegate of "ResourceModificationCancelled".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void ResourceModificationCancelledHandler(object sender, AcMapResourceEventArgs args);
}
