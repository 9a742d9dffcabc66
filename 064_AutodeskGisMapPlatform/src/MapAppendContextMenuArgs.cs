using Autodesk.Gis.Map.Platform.Internal;

namespace Autodesk.Gis.Map.Platform
{
    /// OnMapAppendContextMenu event handler delegate.
    /// <summary>
    /// Represent the delegate of "MapAppendContextMenu".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void MapAppendContextMenuHandler(object sender, AcMapContextMenuItemEventArgs args);
}
