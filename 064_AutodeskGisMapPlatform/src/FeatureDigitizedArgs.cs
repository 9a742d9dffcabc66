using Autodesk.Gis.Map.Platform.Internal;

namespace Autodesk.Gis.Map.Platform
{
    /// OnFeatureDigitized event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureDigitized".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void FeatureDigitizedHandler(object sender, AcMapEditingEventArgs args);
}
