using Autodesk.Gis.Map.Platform.Internal;

namespace Autodesk.Gis.Map.Platform
{
    /// OnCreateCommandInvoked event handler delegate.
    /// <summary>
    /// Represent the delegate of "CreateCommandInvoked".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void CreateCommandInvokedHandler(object sender, AcMapCommandInvokedEventArgs args);
}
