namespace Autodesk.Gis.Map.Platform
{
    /// OnLongTransactionActivated event handler delegate.
    /// <summary>
    /// Represent the delegate of "LongTransactionActivated".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void LongTransactionActivatedHandler(object sender, AcMapLongTransactionEventArgs args);
}
