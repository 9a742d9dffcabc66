using Autodesk.Gis.Map.Platform.Internal;

namespace Autodesk.Gis.Map.Platform
{
    /// SchemaEditorOpening event handler delegate.
    /// <summary>
    /// Represent the delegate of "SchemaEditorOpening".
    /// </summary>
    /// <param name="args">Event argument</param>
    public delegate void SchemaEditorOpeningHandler(object sender, SchemaEditorOpeningEventArgs args);
}
