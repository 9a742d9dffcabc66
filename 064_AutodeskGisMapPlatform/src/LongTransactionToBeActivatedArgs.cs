namespace Autodesk.Gis.Map.Platform
{
    /// OnLongTransactionToBeActivated event handler delegate.
    /// <summary>
    /// Represent the delegate of "LongTransactionToBeActivated".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void LongTransactionToBeActivatedHandler(object sender, AcMapLongTransactionToBeEventArgs args);
}
