using System.Collections.Generic;
using System.Drawing;
using Autodesk.Gis.StylePreview;
using Autodesk.Gis.UI.ExpressionEditor;
using Autodesk.Gis.UI.StyleEditor;

// The editor's host context, as the map add-on hands it in: no library resources here, so
// symbols are inline.
class EditorContext : IStyleEditorContext
{
    public IUtilityContext UtilityContext { get { return null; } }
    public EvaluatorContextBase ExpressionEditorContext { get { return null; } }
    public IStylePreviewContext StylePreviewContext { get { return null; } }
    public Color InvokeColorPicker(Color color) { return Color.Empty; }
}
