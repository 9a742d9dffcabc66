using Autodesk.Gis.Map.Platform.Internal;

namespace Autodesk.Gis.Map.Platform
{
    /// OnGripEditBegin event handler delegate.
    /// <summary>
    /// Represent the delegate of "GripEditBegin".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void GripEditBeginHandler(object sender, AcMapGripEditEventArgs args);
}
