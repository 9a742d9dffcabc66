using System;

namespace Renritor.Plot.Api
{
    /// <summary>
    /// These enums start at 1, so a default (0) value is not any defined member.
    /// </summary>
    internal enum ViewMode { Preview = 1, ModelView }

    internal enum RenderTargetKind
    {
        Viewport = 1, PreviewBlockReference, ModelBlockReference, BlockEntity
    }

    internal enum PlotSource { PlotMap = 1, External }

    /// <summary>
    /// Parameterless callback
    /// </summary>
    internal delegate void VoidCallback();

    /// <summary>
    /// Enum to specify the different modification types for layer's that are an exception
    /// in comparison to the original layer.
    /// </summary>
    public enum QuadatorLayerModificationType
    {
        /// <summary>
        /// Plain values, not flags. Retrieval (3) is not meant as Creation|Deletion.
        /// </summary>
        Unknown = 0,
        Creation = 1,
        Deletion = 2,
        Retrieval = 3,
        Modification = 4
    }


}
