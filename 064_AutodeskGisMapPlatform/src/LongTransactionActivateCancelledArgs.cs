namespace Autodesk.Gis.Map.Platform
{
    /// OnLongTransactionActivateCancelled event handler delegate.
    /// <summary>
    /// Represent the delegate of "LongTransactionActivateCancelled".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void LongTransactionActivateCancelledHandler(object sender, AcMapLongTransactionEventArgs args);
}
