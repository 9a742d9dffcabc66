// Stand-in for the map add-on's utility library (Autodesk.Gis.Utility): StyleConverter, which turns a
// layer's standard styles (point, line and area type styles) into the enhanced form (composite type
// styles whose rules draw inline simple symbol definitions), for a map in enhanced display mode.
using System.Xml;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Gis.ObjectModels.SymbolDefinition;

namespace Autodesk.Gis.Utility
{
    public class StyleConverter
    {
        /// <param name="drawing">The drawing whose map the styles are for.</param>
        public StyleConverter(string drawing)
        {
            Drawing = drawing;
        }

        public string Drawing { get; private set; }

        public string ConvertStandardToEnhancedStyles(string layerDefinitionXml)
        {
            return ConvertStandardToEnhancedStyles(new LayerDefinition(layerDefinitionXml)).Serialize(false);
        }

        /// <summary>Replaces each standard style of each scale range by a composite style with one rule per rule.</summary>
        public LayerDefinition ConvertStandardToEnhancedStyles(LayerDefinition layerDefinition)
        {
            var vector = layerDefinition.BaseLayerDefinition as VectorLayerDefinition;
            if (vector == null)
                return layerDefinition;
            foreach (VectorScaleRange range in vector.VectorScaleRanges)
                for (int i = 0; i < range.FeatureTypeStyles.Count; i++)
                {
                    var composite = new CompositeTypeStyle();
                    FeatureTypeStyle style = range.FeatureTypeStyles[i];
                    if (style is AreaTypeStyle)
                        foreach (AreaRule rule in ((AreaTypeStyle)style).AreaRules)
                            composite.CompositeRules.Add(Rule(rule.Filter, rule.LegendLabel, "AreaUsage",
                                Path(rule.AreaSymbolization2D.Fill, rule.AreaSymbolization2D.Stroke, "M 0,0 L 1,0 L 1,1 L 0,1 Z")));
                    else if (style is LineTypeStyle)
                        foreach (LineRule rule in ((LineTypeStyle)style).LineRules)
                            composite.CompositeRules.Add(Rule(rule.Filter, rule.LegendLabel, "LineUsage",
                                Path(null, rule.LineSymbolization2Ds.Count > 0 ? rule.LineSymbolization2Ds[0] : null, "M 0,0 L 1,0")));
                    else if (style is PointTypeStyle)
                        foreach (PointRule rule in ((PointTypeStyle)style).PointRules)
                        {
                            var mark = rule.PointSymbolization2D.Symbol as MarkSymbol;
                            composite.CompositeRules.Add(Rule(rule.Filter, rule.LegendLabel, "PointUsage",
                                Path(mark == null ? null : mark.Fill, mark == null ? null : mark.Edge, "M -0.5,-0.5 L 0.5,-0.5 L 0.5,0.5 L -0.5,0.5 Z")));
                        }
                    else
                        continue;
                    range.FeatureTypeStyles[i] = composite;
                }
            return layerDefinition;
        }

        private static string Color(string argb)
        {
            return string.IsNullOrEmpty(argb) ? "" : "0x" + argb;
        }

        private static string Path(Fill fill, Stroke stroke, string geometry)
        {
            string path = "<Path><Geometry>" + geometry + "</Geometry>";
            if (fill != null)
                path += "<FillColor>" + Color(fill.ForegroundColor) + "</FillColor>";
            if (stroke != null)
                path += "<LineColor>" + Color(stroke.Color) + "</LineColor><LineWeight>" + stroke.Thickness + "</LineWeight>";
            return path + "</Path>";
        }

        private static CompositeRule Rule(string filter, string legendLabel, string usage, string path)
        {
            var doc = new XmlDocument();
            XmlElement element = doc.CreateElement("SimpleSymbolDefinition");
            element.InnerXml = "<Name>" + usage + "</Name><Graphics>" + path + "</Graphics><" + usage + "/>";
            var instance = new SymbolInstance { SimpleSymbolDefinition = new SimpleSymbolDefinition(element) };
            var rule = new CompositeRule { Filter = filter, LegendLabel = legendLabel, CompositeSymbolization = new CompositeSymbolization() };
            rule.CompositeSymbolization.SymbolInstances.Add(instance);
            return rule;
        }
    }
}
