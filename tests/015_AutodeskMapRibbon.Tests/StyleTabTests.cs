using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Map.Ribbon;
using Xunit;

// The style tab's geometry panel (its radio buttons are WPF; the rules behind them are not): when
// the current layer changes, the geometries its range's rules draw are enabled and one is checked.
public class StyleTabTests
{
    [Fact]
    public void GeometryPanelFollowsTheCurrentLayersRules()
    {
        StyleTabContext tab = new StyleTabContext();
        StyleRibbonTabContextManager.CurrentStyleTab = tab;
        StyleTabGeometryPanelContext geometry = new StyleTabGeometryPanelContext();
        Assert.Same(geometry, tab.GeometryPanelContext);
        GeometryContextType raised = GeometryContextType.Unspecified;
        geometry.SelectedGeometryTypeChanged += g => raised = g;

        StyleRibbonInfoAccessor.CurrentLayerDef = new LayerDefinition(
            "<LayerDefinition><VectorLayerDefinition><VectorScaleRange><CompositeTypeStyle><CompositeRule><CompositeSymbolization>"
            + "<SymbolInstance><GeometryContext>LineString</GeometryContext></SymbolInstance>"
            + "<SymbolInstance><GeometryContext>Polygon</GeometryContext></SymbolInstance>"
            + "</CompositeSymbolization></CompositeRule></CompositeTypeStyle></VectorScaleRange></VectorLayerDefinition></LayerDefinition>");
        StyleRibbonInfoAccessor.CurrentVectorScaleRangeIndex = 0;
        StyleRibbonInfoAccessor.CurrentGeomTypeSelection = GeometryContextType.Polygon;
        tab.SynchronizeWithCurrentLayer();

        Assert.False(geometry.PointContext.IsEnabled);
        Assert.True(geometry.LineContext.IsEnabled && geometry.PolygonContext.IsEnabled);
        Assert.True(geometry.PolygonContext.IsChecked);
        Assert.Equal(GeometryContextType.Polygon, raised);

        // A geometry the layer does not draw gives way to the first one it does.
        StyleRibbonInfoAccessor.CurrentGeomTypeSelection = GeometryContextType.Point;
        tab.SynchronizeWithCurrentLayer();
        Assert.True(geometry.LineContext.IsChecked);
        Assert.False(geometry.PolygonContext.IsChecked);
        Assert.Equal(GeometryContextType.LineString, raised);
    }
}
