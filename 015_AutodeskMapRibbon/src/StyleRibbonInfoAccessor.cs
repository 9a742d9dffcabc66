using System;
using System.Collections.Generic;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;
using Autodesk.Gis.UI.StyleEditor;

namespace Autodesk.Map.Ribbon
{
    /// <summary>
    /// What the style tab shows, shared by its panels: the layer whose style it edits (set by the
    /// host when the selected layer changes; the previous one is kept so the tab can stop
    /// listening to it), its scale range and geometry, the rules being edited and the symbol or
    /// label picked for each geometry.
    /// </summary>
    public static class StyleRibbonInfoAccessor
    {
        private static LayerDefinition _currentLayerDef;
        private static readonly Dictionary<GeometryContextType, int> _symbolIndex = new Dictionary<GeometryContextType, int>();
        private static readonly Dictionary<GeometryContextType, int> _labelIndex = new Dictionary<GeometryContextType, int>();

        /// <summary>The host's style editor context the tab's rule view models are made with.</summary>
        public static IStyleEditorContext StyleEditorContext { get; set; }

        public static LayerDefinition CurrentLayerDef
        {
            get { return _currentLayerDef; }
            set
            {
                if (_currentLayerDef == value)
                    return;
                PreviouslySelectedLayerDef = _currentLayerDef;
                _currentLayerDef = value;
            }
        }

        public static LayerDefinition PreviouslySelectedLayerDef { get; private set; }

        /// <summary>The vector layer of the current layer, or null for another kind of layer.</summary>
        public static VectorLayerDefinition CurrentVectorLayerDef
        {
            get { return _currentLayerDef != null ? _currentLayerDef.BaseLayerDefinition as VectorLayerDefinition : null; }
        }

        /// <summary>Whether the current layer is a text layer (null when not known).</summary>
        public static bool? IsCurrentLayerText { get; set; }

        public static int? CurrentVectorScaleRangeIndex { get; set; }

        public static GeometryContextType CurrentGeomTypeSelection { get; set; }

        public static CompositeRuleViewModel CurrentSymbolRuleVM { get; set; }

        public static CompositeRuleViewModel CurrentLabelRuleVM { get; set; }

        public static CompositeRuleViewModel FirstRuleVMofCurrentTypeStyle { get; set; }

        /// <summary>Set when the whole symbol of an instance was replaced (the ribbon's symbol combo).</summary>
        public static bool IsChangedByRibbonSymbolCombo { get; set; }

        /// <summary>Whether a symbol or label picked before is to be picked again after a change.</summary>
        public static bool PreferredIndexPick { get; private set; }

        public static void SetCurrentSymbolIndexSelection(GeometryContextType geometry, int index)
        {
            _symbolIndex[geometry] = index;
            CurrentGeomTypeSelection = geometry;
            PreferredIndexPick = true;
        }

        public static void SetCurrentLabelIndexSelection(GeometryContextType geometry, int index)
        {
            _labelIndex[geometry] = index;
            CurrentGeomTypeSelection = geometry;
            PreferredIndexPick = true;
        }

        /// <summary>The symbol picked last for the geometry, or -1.</summary>
        public static int GetCurrentSymbolIndexSelection(GeometryContextType geometry)
        {
            int index;
            return PreferredIndexPick && _symbolIndex.TryGetValue(geometry, out index) ? index : -1;
        }

        /// <summary>The label picked last for the geometry, or -1.</summary>
        public static int GetCurrentLabelIndexSelection(GeometryContextType geometry)
        {
            int index;
            return PreferredIndexPick && _labelIndex.TryGetValue(geometry, out index) ? index : -1;
        }

        public static void ClearCurrentSymbolAndLabelIndexSelection()
        {
            _symbolIndex.Clear();
            _labelIndex.Clear();
            PreferredIndexPick = false;
        }

        /// <summary>Raised when the current layer's symbol definitions change (the previews redraw).</summary>
        public static event EventHandler<SymbolDefChangedEventArgs> SymbolDefChangedOnCurrentLayer;

        public static void NotifySymbolDefChangeOnCurrentLayer(object sender, bool suppressRegen)
        {
            if (SymbolDefChangedOnCurrentLayer != null)
                SymbolDefChangedOnCurrentLayer(sender, new SymbolDefChangedEventArgs(suppressRegen, IsChangedByRibbonSymbolCombo));
            IsChangedByRibbonSymbolCombo = false;
        }
    }

    public class SymbolDefChangedEventArgs : EventArgs
    {
        public SymbolDefChangedEventArgs(bool suppressRegen, bool byRibbonSymbolCombo)
        {
            SuppressRegen = suppressRegen;
            ByRibbonSymbolCombo = byRibbonSymbolCombo;
        }

        /// <summary>A rule asked that the drawing not be regenerated for this change.</summary>
        public bool SuppressRegen { get; private set; }

        /// <summary>The whole symbol was replaced from the ribbon's symbol combo.</summary>
        public bool ByRibbonSymbolCombo { get; private set; }
    }

    /// <summary>The style tab the ribbon shows, which its panels register with when made.</summary>
    public static class StyleRibbonTabContextManager
    {
        public static StyleTabContext CurrentStyleTab { get; set; }
    }
}
