using System.Drawing;
using Autodesk.Gis.StylePreview;
using Autodesk.Gis.UI.ExpressionEditor;

namespace Autodesk.Gis.UI.StyleEditor
{
    /// <summary>
    /// What the host of a style editor hands it: the host's utilities, the preview engine's context,
    /// the expression editor's evaluator context (the layer's feature classes and their properties)
    /// and the host's colour picker.
    /// </summary>
    public interface IStyleEditorContext
    {
        IUtilityContext UtilityContext { get; }

        IStylePreviewContext StylePreviewContext { get; }

        EvaluatorContextBase ExpressionEditorContext { get; }

        /// <summary>The colour the user picks starting from the one given; Color.Empty when cancelled.</summary>
        Color InvokeColorPicker(Color colorIn);
    }

    /// <summary>The host's utilities the style editor hands on to its helpers (none is asked for here).</summary>
    public interface IUtilityContext
    {
    }

    /// <summary>Converts a font height between the style's units and the CAD program's (bToQuadator: towards the CAD program).</summary>
    public delegate double FontHeightConvertion(double height, bool bToQuadator);
}

// The style editor's view model namespace, which the enhanced editor imports without using a type of it.
namespace Autodesk.Gis.UI.StyleEditor.ViewModel
{
    internal static class NamespaceMarker
    {
    }
}
