using Autodesk.Gis.Map.Platform.Internal;

namespace Autodesk.Gis.Map.Platform
{
    /// OnIsEditingCloningSupported event handler delegate.
    /// <summary>
    /// Represent the delegate of "IsEditingCloningSupported".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void IsEditingCloningSupportedHandler(object sender, AcMapEditingCloningSupportedEventArgs args);
}
