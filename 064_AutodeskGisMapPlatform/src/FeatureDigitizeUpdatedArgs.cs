using Autodesk.Gis.Map.Platform.Internal;

namespace Autodesk.Gis.Map.Platform
{
    /// OnFeatureDigitizeUpdated event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureDigitizeUpdated".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void FeatureDigitizeUpdatedHandler(object sender, AcMapEditingEventArgs args);
}
