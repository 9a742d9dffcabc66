namespace Autodesk.Gis.Map.Platform
{
    /// OnResourceModified event handler delegate.
    /// <summary>
    /// Represent the delegate of "ResourceModified".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void ResourceModifiedHandler(object sender, AcMapResourceEventArgs args);
}
