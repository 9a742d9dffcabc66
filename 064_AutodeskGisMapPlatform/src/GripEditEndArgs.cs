using Autodesk.Gis.Map.Platform.Internal;

namespace Autodesk.Gis.Map.Platform
{
    /// OnGripEditEnd event handler delegate.
    /// <summary>
    /// Represent the delegate of "GripEditEnd".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void GripEditEndHandler(object sender, AcMapGripEditEventArgs args);
}
