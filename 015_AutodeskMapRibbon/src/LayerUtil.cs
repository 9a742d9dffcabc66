using System.Collections.Generic;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Gis.UI.EnhancedStyleEditor;
using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;

namespace Autodesk.Map.Ribbon
{
    /// <summary>
    /// The style tab's view of the current layer: the composite type style of the current scale
    /// range that draws the geometry the tab shows.
    /// </summary>
    public static class LayerUtil
    {
        /// <summary>
        /// The current range's composite type style for the tab's geometry (the first composite
        /// type style where no rule of one names it); with createIfNone a new empty one is added
        /// where the range has none. Null without a current vector layer and range.
        /// </summary>
        public static CompositeTypeStyleViewModel GetSelectedCompositeTypeStyle(bool createIfNone)
        {
            VectorLayerDefinition layer = StyleRibbonInfoAccessor.CurrentVectorLayerDef;
            int? rangeIndex = StyleRibbonInfoAccessor.CurrentVectorScaleRangeIndex;
            if (layer == null || rangeIndex == null || rangeIndex.Value < 0 || rangeIndex.Value >= layer.VectorScaleRanges.Count)
                return null;
            VecScaleRange range = layer.VectorScaleRanges[rangeIndex.Value] as VecScaleRange;
            if (range == null)
                return null;
            CompositeTypeStyle first = null;
            foreach (FeatureTypeStyle style in range.FeatureTypeStyles)
            {
                CompositeTypeStyle composite = style as CompositeTypeStyle;
                if (composite == null)
                    continue;
                if (first == null)
                    first = composite;
                foreach (CompositeRule rule in composite.CompositeRules)
                {
                    GeometryContextType geometry = SymbolizationHelper.SymbolizationForSingleGeometry(rule.CompositeSymbolization);
                    if (geometry == StyleRibbonInfoAccessor.CurrentGeomTypeSelection || geometry == GeometryContextType.Multi)
                        return new CompositeTypeStyleViewModel(composite);
                }
            }
            if (first == null && createIfNone)
            {
                first = new CompositeTypeStyle();
                range.FeatureTypeStyles.Add(first);
            }
            return first != null ? new CompositeTypeStyleViewModel(first) : null;
        }
    }

    /// <summary>A composite type style with a view model for each of its rules.</summary>
    public class CompositeTypeStyleViewModel
    {
        public CompositeTypeStyleViewModel(CompositeTypeStyle style)
        {
            CompositeTypeStyle = style;
            Rules = new List<CompositeRuleViewModel>();
            foreach (CompositeRule rule in style.CompositeRules)
                Rules.Add(new CompositeRuleViewModel(rule, StyleRibbonInfoAccessor.StyleEditorContext));
        }

        public CompositeTypeStyle CompositeTypeStyle { get; private set; }

        public List<CompositeRuleViewModel> Rules { get; private set; }
    }
}
