/*
 * Holds the state of the style tab's geometry panel: three button contexts for point, line and
 * polygon, plus the current geometry type. When a layer becomes current, OnCurrentLayerChanged
 * enables the buttons for the geometry types found in the chosen scale range's composite styles,
 * then checks one of them. A button becoming checked is passed on through
 * SelectedGeometryTypeChanged. The constructor registers the panel with the current style tab, and
 * setting CurrentGeometryType refreshes the first rule published through StyleRibbonInfoAccessor.
 */
using System;
using System.ComponentModel;

using GeometryContextType = Autodesk.Gis.ObjectModels.LayerDefinition.GeometryContextType;

using Autodesk.Windows;
using Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel;
using Autodesk.Spatial.Studio.UI;

namespace Autodesk.Map.Ribbon
{
    public class StyleTabGeometryPanelContext : RibbonItem
    {
        public delegate void SelectedGeometryChangedHandler(GeometryContextType newGeomType);
        /// <summary>
        /// Raised with a button's geometry type when that button's IsChecked changes to true.
        /// Unchecking raises nothing.
        /// </summary>
        public event SelectedGeometryChangedHandler SelectedGeometryTypeChanged;

        public StyleTabGeometryPanelContext()
        {
            // This assignment goes through the property setter, so the first rule is published
            // even when no style tab is current.
            CurrentGeometryType = GeometryContextType.Unspecified;

            StyleTabContext ribbonStyleContext = StyleRibbonTabContextManager.CurrentStyleTab;
            // Without a current style tab, the three button contexts stay null and the panel is
            // not registered. OnCurrentLayerChanged dereferences them, so it needs an instance
            // built while a style tab was current.
            if (ribbonStyleContext == null)
                return;

            PointContext = new GeometryTypeButtonContext(GeometryContextType.Point);
            LineContext = new GeometryTypeButtonContext(GeometryContextType.LineString);
            PolygonContext = new GeometryTypeButtonContext(GeometryContextType.Polygon);

            PointContext.PropertyChanged += new PropertyChangedEventHandler(FeatureTypeContext_PropertyChanged);
            LineContext.PropertyChanged += new PropertyChangedEventHandler(FeatureTypeContext_PropertyChanged);
            PolygonContext.PropertyChanged += new PropertyChangedEventHandler(FeatureTypeContext_PropertyChanged);

            ribbonStyleContext.GeometryPanelContext = this;
        }

        private GeometryContextType currentGeomType;
        public GeometryContextType CurrentGeometryType
        {
            get
            {
                return this.currentGeomType;
            }
            set
            {
                this.currentGeomType = value;
                // The stored type plays no part in this lookup. Every assignment re-reads the
                // selected composite type style and publishes its first rule, or null when there
                // is no style or it has no rules.
                var compositeVM = LayerUtil.GetSelectedCompositeTypeStyle(false);
                if (compositeVM != null && compositeVM.Rules != null && compositeVM.Rules.Count > 0)
                    StyleRibbonInfoAccessor.FirstRuleVMofCurrentTypeStyle = compositeVM.Rules[0];
                else
                    StyleRibbonInfoAccessor.FirstRuleVMofCurrentTypeStyle = null;
            }
        }
        public GeometryTypeButtonContext PointContext { get; set; }
        public GeometryTypeButtonContext LineContext { get; set; }
        public GeometryTypeButtonContext PolygonContext { get; set; }

        public int CurrentVectorScaleRangeIndex { get; set; }

        private void FeatureTypeContext_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            GeometryTypeButtonContext type = sender as GeometryTypeButtonContext;
            // Forwards only an IsChecked change that leaves the button checked, and only when the
            // event has subscribers.
            if (type != null && type.IsChecked && e.PropertyName == "IsChecked" && this.SelectedGeometryTypeChanged != null)
                this.SelectedGeometryTypeChanged(type.Type);
        }

        public void OnCurrentLayerChanged(Gis.ObjectModels.LayerDefinition.VectorLayerDefinition layerDef, int currentVectorScaleRangeIndex)
        {
            // Reset runs first, so each early return below leaves the buttons as Reset left them.
            this.PointContext.Reset();
            this.LineContext.Reset();
            this.PolygonContext.Reset();

            // layer defn is null...
            if (layerDef == null || layerDef.VectorScaleRanges.Count < 1)
                return;

            // An index past the last scale range also returns early. A negative index skips the
            // scan but still reaches the selection step below.
            if (currentVectorScaleRangeIndex >= layerDef.VectorScaleRanges.Count)
                return;

            if (currentVectorScaleRangeIndex >= 0)
            {
                // Only CompositeTypeStyle entries are read. Each symbol instance of each rule
                // enables the button for its point, line string or polygon context; any other
                // context is ignored.
                foreach (var feature in ((Gis.ObjectModels.LayerDefinition.VecScaleRange)layerDef.VectorScaleRanges[currentVectorScaleRangeIndex]).FeatureTypeStyles)
                {
                    if (feature != null && feature is Gis.ObjectModels.LayerDefinition.CompositeTypeStyle)
                    {
                        Gis.ObjectModels.LayerDefinition.CompositeTypeStyle compType = feature as Gis.ObjectModels.LayerDefinition.CompositeTypeStyle;
                        foreach (var rule in compType.CompositeRules)
                        {
                            foreach (var geomType in rule.CompositeSymbolization.SymbolInstances)
                            {
                                switch (geomType.GeometryContext)
                                {
                                    case GeometryContextType.LineString:
                                        this.LineContext.IsEnabled = true;
                                        break;
                                    case GeometryContextType.Point:
                                        this.PointContext.IsEnabled = true;
                                        break;
                                    case GeometryContextType.Polygon:
                                        this.PolygonContext.IsEnabled = true;
                                        break;
                                }
                            }
                        }
                    }
                }
            }

            // Prefers the previously selected geometry type if its button is enabled; otherwise it
            // checks the first enabled button in the order point, line, polygon. Example: a
            // previous selection of Polygon on a layer with only line and point symbols checks
            // Point. If no button is enabled, none is checked here.
            GeometryTypeButtonContext currentGeom = null;
            switch (StyleRibbonInfoAccessor.CurrentGeomTypeSelection)
            {
                case GeometryContextType.Point:
                    if (this.PointContext.IsEnabled)
                        currentGeom = this.PointContext;
                    break;
                case GeometryContextType.LineString:
                    if (this.LineContext.IsEnabled)
                        currentGeom = this.LineContext;
                    break;
                case GeometryContextType.Polygon:
                    if (this.PolygonContext.IsEnabled)
                        currentGeom = this.PolygonContext;
                    break;
                default:
                    break;
            }
            
            if (currentGeom != null)
                currentGeom.IsChecked = true;
            else if (this.PointContext.IsEnabled)
                this.PointContext.IsChecked = true;
            else if (this.LineContext.IsEnabled)
                this.LineContext.IsChecked = true;
            else if (this.PolygonContext.IsEnabled)
                this.PolygonContext.IsChecked = true;
        }
    }
}
