using Autodesk.Gis.Map.Platform.Internal;

namespace Autodesk.Gis.Map.Platform
{
    /// OnGripEditDrag event handler delegate.
    /// <summary>
    /// Represent the delegate of "GripEditDrag".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void GripEditDragHandler(object sender, AcMapGripEditEventArgs args);
}
