namespace Autodesk.Gis.Map.Platform
{
    /// OnPrintLayoutElementAdded event handler delegate.
    /// <summary>
    /// Represent the delegate of "PrintLayoutElementAdded".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void PrintLayoutElementAddedHandler(object sender, AcMapPrintLayoutElementEventArgs args);
}
