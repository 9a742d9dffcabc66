namespace Autodesk.Gis.Map.Platform
{
    /// OnFeatureToBeInserted event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureToBeInserted".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void FeatureToBeInsertedHandler(object sender, AcMapFeatureToBeEventArgs args);
}
