/*
 * Builds the standard point, line and area symbol lists from XML markup strings and parses them
 * into simple symbol definitions. Each property builds its list on first read and returns the same
 * list afterwards. The markup helpers nest: a builder for each kind (marker, line, point line,
 * area, label) combines path or text graphics, a usage element and a parameter definition. Simple
 * then wraps that with the name, and Parse loads the XML. Graphics refer to parameters by
 * %IDENTIFIER% placeholders, so every placeholder a builder emits needs a matching Parameter_
 * entry in the same definition.
 */
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using Autodesk.Gis.ObjectModels.SymbolDefinition;

namespace Autodesk.Gis.UI.EnhancedStyleEditor
{
    /// <summary>
    /// The symbols the symbol combos offer for point, line and area symbols. The last two point
    /// symbols are the label symbols (a text and a rich text). Colours, line weight and, for text,
    /// the text's settings are parameters, so each instance overrides them. Sizes are millimetres.
    /// </summary>
    public static class StandardSymbols
    {
        /// <summary>
        /// Null until the matching property is first read; each then holds the list it built.
        /// </summary>
        private static List<SymbolDefinitionBase> _pointSymbols;
        private static List<SymbolDefinitionBase> _lineSymbols;
        private static List<SymbolDefinitionBase> _areaSymbols;

        /// <summary>The line symbols that repeat a point marker along the line.</summary>
        private static readonly string[] PointLineSymbolNames = { "Squares", "Circles" };

        /// <summary>
        /// Parameters for filled paths: FILLCOLOR, LINECOLOR and LINEWEIGHT, matching the three
        /// placeholders PathMarkup emits when filled is true; default weight 0.25.
        /// </summary>
        private static readonly string PathParameters =
            Parameter_("FILLCOLOR", "0xFFFFFFFF", "FillColor") + Parameter_("LINECOLOR", "0xFF000000", "LineColor")
            + Parameter_("LINEWEIGHT", "0.25", "LineWeight");

        /// <summary>
        /// Parameters for unfilled paths, without FILLCOLOR because PathMarkup then emits no fill
        /// placeholder; default weight 0.5.
        /// </summary>
        private static readonly string StrokeParameters =
            Parameter_("LINECOLOR", "0xFF000000", "LineColor") + Parameter_("LINEWEIGHT", "0.5", "LineWeight");

        public static IList<SymbolDefinitionBase> PointSymbols
        {
            get
            {
                // Built once on first read; later reads return the same list object, so changes a
                // caller makes to it stay.
                if (_pointSymbols == null)
                {
                    _pointSymbols = new List<SymbolDefinitionBase>
                    {
                        Marker("Square", "M -2,-2 L 2,-2 L 2,2 L -2,2 Z"),
                        Marker("Circle", "M -2,0 A 2,2 0 1 1 2,0 A 2,2 0 1 1 -2,0 Z"),
                        Marker("Triangle", "M -2,-1.73 L 2,-1.73 L 0,1.73 Z"),
                        Marker("Cross", "M -2,0 L 2,0 M 0,-2 L 0,2"),
                        Label("Text", "'Plain'"),
                        Label("Rich text", "'MTEXT'"),
                    };
                }
                return _pointSymbols;
            }
        }

        public static IList<SymbolDefinitionBase> LineSymbols
        {
            get
            {
                if (_lineSymbols == null)
                {
                    // Each geometry is repeated along the line every repeat millimetres: Solid's
                    // 10 mm stroke every 10 mm joins up, Dash draws 6 mm and leaves 4 mm, Dot
                    // draws 0.5 mm every 2 mm.
                    _lineSymbols = new List<SymbolDefinitionBase>
                    {
                        Line("Solid", "M 0,0 L 10,0", "10"),
                        Line("Dash", "M 0,0 L 6,0", "10"),
                        Line("Dot", "M 0,0 L 0.5,0", "2"),
                        PointLine("Squares", "M -1,-1 L 1,-1 L 1,1 L -1,1 Z"),
                        PointLine("Circles", "M -1,0 A 1,1 0 1 1 1,0 A 1,1 0 1 1 -1,0 Z"),
                    };
                }
                return _lineSymbols;
            }
        }

        public static IList<SymbolDefinitionBase> AreaSymbols
        {
            get
            {
                if (_areaSymbols == null)
                {
                    // Both tile in X and Y by repeat: Solid's 1 mm filled square every 1 mm covers
                    // the area, while Hatch's unfilled 5 mm diagonal every 5 mm gives parallel
                    // lines.
                    _areaSymbols = new List<SymbolDefinitionBase>
                    {
                        Area("Solid", "M 0,0 L 1,0 L 1,1 L 0,1 Z", "1", true),
                        Area("Hatch", "M 0,0 L 5,5", "5", false),
                    };
                }
                return _areaSymbols;
            }
        }

        /// <summary>Whether the named symbol is a standard line symbol repeating a point marker.</summary>
        public static bool IsPointLineSymbol(string name)
        {
            // Matches by name only, so PointLineSymbolNames must stay in step with the PointLine
            // entries of LineSymbols; a null name gives false.
            return PointLineSymbolNames.Contains(name);
        }

        #region Markup

        /// <summary>
        /// Builds one Parameter element, e.g. LINEWEIGHT, 0.25, LineWeight gives that identifier,
        /// default value and data type; the values go in as they are, so they must already be valid
        /// XML text.
        /// </summary>
        private static string Parameter_(string identifier, string defaultValue, string dataType)
        {
            return "<Parameter><Identifier>" + identifier + "</Identifier><DefaultValue>" + defaultValue
                + "</DefaultValue><DataType>" + dataType + "</DataType></Parameter>";
        }

        /// <summary>
        /// Only a filled path gets the FILLCOLOR placeholder, so a filled path goes with
        /// PathParameters and an unfilled one with StrokeParameters.
        /// </summary>
        private static string PathMarkup(string geometry, bool filled)
        {
            return "<Graphics><Path><Geometry>" + geometry + "</Geometry>"
                + (filled ? "<FillColor>%FILLCOLOR%</FillColor>" : "")
                + "<LineColor>%LINECOLOR%</LineColor><LineWeight>%LINEWEIGHT%</LineWeight>"
                + "<LineWeightScalable>true</LineWeightScalable><LineCap>'Round'</LineCap><LineJoin>'Round'</LineJoin></Path></Graphics>";
        }

        /// <summary>
        /// Throws XmlDocument's exception on markup that is not well-formed; the root element goes
        /// to the SimpleSymbolDefinition constructor.
        /// </summary>
        internal static SimpleSymbolDefinition Parse(string markup)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(markup);
            return new SimpleSymbolDefinition(doc.DocumentElement);
        }

        private static SimpleSymbolDefinition Simple(string name, string body)
        {
            // The name is inserted as it is, so it must not hold characters XML would read as
            // markup.
            return Parse("<SimpleSymbolDefinition><Name>" + name + "</Name>" + body + "</SimpleSymbolDefinition>");
        }

        private static SimpleSymbolDefinition Marker(string name, string geometry)
        {
            // A filled path with a point usage at angle 0 and no origin offset; the geometries are
            // centred on the origin, e.g. Square spans -2 to 2, a 4 mm marker.
            return Simple(name, PathMarkup(geometry, true)
                + "<PointUsage><AngleControl>'FromAngle'</AngleControl><Angle>0</Angle><OriginOffsetX>0</OriginOffsetX><OriginOffsetY>0</OriginOffsetY></PointUsage>"
                + "<ParameterDefinition>" + PathParameters + "</ParameterDefinition>");
        }

        private static string LineUsage(string repeat)
        {
            // The angle follows the line's geometry, and the path is copied every repeat units
            // along it with no start or end offset.
            return "<LineUsage><AngleControl>'FromGeometry'</AngleControl><UnitsControl>'Absolute'</UnitsControl>"
                + "<VertexControl>'OverlapWrap'</VertexControl><Angle>0</Angle><StartOffset>0</StartOffset>"
                + "<EndOffset>0</EndOffset><Repeat>" + repeat + "</Repeat></LineUsage>";
        }

        private static SimpleSymbolDefinition Line(string name, string geometry, string repeat)
        {
            return Simple(name, PathMarkup(geometry, false) + LineUsage(repeat)
                + "<ParameterDefinition>" + StrokeParameters + "</ParameterDefinition>");
        }

        private static SimpleSymbolDefinition PointLine(string name, string geometry)
        {
            // A filled marker repeated every 5 mm, e.g. the 2 mm square of Squares leaves 3 mm
            // between copies.
            return Simple(name, PathMarkup(geometry, true) + LineUsage("5")
                + "<ParameterDefinition>" + PathParameters + "</ParameterDefinition>");
        }

        private static SimpleSymbolDefinition Area(string name, string geometry, string repeat, bool filled)
        {
            // The parameter set follows filled, so the placeholders emitted and the parameters
            // defined match.
            return Simple(name, PathMarkup(geometry, filled)
                + "<AreaUsage><AngleControl>'FromAngle'</AngleControl><OriginControl>'Global'</OriginControl>"
                + "<ClippingControl>'Clip'</ClippingControl><Angle>0</Angle><RepeatX>" + repeat + "</RepeatX><RepeatY>" + repeat + "</RepeatY></AreaUsage>"
                + "<ParameterDefinition>" + (filled ? PathParameters : StrokeParameters) + "</ParameterDefinition>");
        }

        /// <summary>
        /// A text whose settings are all parameters; markup 'MTEXT' makes it a rich text.
        /// </summary>
        internal static SimpleSymbolDefinition Label(string name, string markup)
        {
            // Each %...% placeholder in the text graphics has a Parameter_ entry below; markup is
            // inserted as given, e.g. 'Plain' or 'MTEXT'.
            return Simple(name,
                "<Graphics><Text><Content>%CONTENT%</Content><FontName>%FONTNAME%</FontName><Bold>%BOLD%</Bold>"
                + "<Italic>%ITALIC%</Italic><Underlined>%UNDERLINED%</Underlined><Overlined>%OVERLINED%</Overlined>"
                + "<Height>%FONTHEIGHT%</Height><HeightScalable>true</HeightScalable><Angle>0</Angle>"
                + "<HorizontalAlignment>'Center'</HorizontalAlignment><VerticalAlignment>'Halfline'</VerticalAlignment>"
                + "<Justification>%JUSTIFICATION%</Justification><LineSpacing>%LINESPACING%</LineSpacing>"
                + "<TextColor>%TEXTCOLOR%</TextColor><GhostColor>%GHOSTCOLOR%</GhostColor><Markup>" + markup + "</Markup></Text></Graphics>"
                + "<PointUsage><AngleControl>'FromAngle'</AngleControl><Angle>0</Angle><OriginOffsetX>0</OriginOffsetX><OriginOffsetY>0</OriginOffsetY></PointUsage>"
                + "<ParameterDefinition>"
                + Parameter_("CONTENT", "'Text'", "Content") + Parameter_("FONTNAME", "'Arial'", "FontName")
                + Parameter_("BOLD", "false", "Bold") + Parameter_("ITALIC", "false", "Italic")
                + Parameter_("UNDERLINED", "false", "Underlined") + Parameter_("OVERLINED", "false", "Overlined")
                + Parameter_("FONTHEIGHT", "4", "FontHeight") + Parameter_("JUSTIFICATION", "'FromAlignment'", "Justification")
                + Parameter_("LINESPACING", "1.05", "LineSpacing") + Parameter_("TEXTCOLOR", "0xFF000000", "TextColor")
                + Parameter_("GHOSTCOLOR", "0x00FFFFFF", "GhostColor")
                + "</ParameterDefinition>");
        }

        #endregion
    }
}
