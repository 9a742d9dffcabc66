namespace Autodesk.Gis.Map.Platform
{
    /// OnResourceAdded event handler delegate.
    /// <summary>
    /// Represent the delegate of "ResourceAdded".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void ResourceAddedHandler(object sender, AcMapResourceEventArgs args);
}
