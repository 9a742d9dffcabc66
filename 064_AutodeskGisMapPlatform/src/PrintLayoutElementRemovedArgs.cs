namespace Autodesk.Gis.Map.Platform
{
    /// OnPrintLayoutElementRemoved event handler delegate.
    /// <summary>
    /// Represent the delegate of "PrintLayoutElementRemoved".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void PrintLayoutElementRemovedHandler(object sender, AcMapPrintLayoutElementEventArgs args);
}
