using Autodesk.Gis.Map.Platform.Internal;

namespace Autodesk.Gis.Map.Platform
{
    /// OnFeatureToBeGripEdited event handler delegate.
    /// <summary>
    /// Represent the delegate of "FeatureToBeGripEdited".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void FeatureToBeGripEditedHandler(object sender, AcMapGripEditEventArgs args);
}
