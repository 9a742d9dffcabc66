namespace Autodesk.Gis.Map.Platform
{
    /// OnFeatureInserted event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureInserted".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void FeatureInsertedHandler(object sender, AcMapFeatureEventArgs args);
}
