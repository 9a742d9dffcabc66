namespace Autodesk.Gis.Map.Platform
{
    /// OnPrintLayoutElementToBeAdded event handler delegate.
    /// <summary>
    /// Represent the delegate of "PrintLayoutElementToBeAdded".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void PrintLayoutElementToBeAddedHandler(object sender, AcMapPrintLayoutElementEventArgs args);
}
