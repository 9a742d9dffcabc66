namespace Autodesk.Gis.Map.Platform
{
    /// OnPrintLayoutElementToBeRemoved event handler delegate.
    /// <summary>
    /// Represent the delegate of "PrintLayoutElementToBeRemoved".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void PrintLayoutElementToBeRemovedHandler(object sender, AcMapPrintLayoutElementEventArgs args);
}
