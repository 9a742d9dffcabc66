namespace Autodesk.Gis.Map.Platform
{
    /// OnResourceAdditionCancelled event handler delegate.
    /// <summary>
    /// Represent the delegate of "ResourceAdditionCancelled".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void ResourceAdditionCancelledHandler(object sender, AcMapResourceEventArgs args);
}
