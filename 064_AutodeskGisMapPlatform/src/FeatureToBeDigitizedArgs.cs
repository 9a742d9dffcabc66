using Autodesk.Gis.Map.Platform.Internal;

namespace Autodesk.Gis.Map.Platform
{
    /// OnFeatureToBeDigitized event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureToBeDigitized".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void FeatureToBeDigitizedHandler(object sender, AcMapEditingEventArgs args);
}
