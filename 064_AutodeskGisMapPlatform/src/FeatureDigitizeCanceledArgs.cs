using Autodesk.Gis.Map.Platform.Internal;

namespace Autodesk.Gis.Map.Platform
{
    /// OnFeatureDigitizeCanceled event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureDigitizeCanceled".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void FeatureDigitizeCanceledHandler(object sender, AcMapEditingEventArgs args);
}
