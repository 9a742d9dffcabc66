/*
 * Builds the starting symbols and instances for the style editor and fills in their settings. The
 * symbol creators return a clone of the first standard symbol of each kind. The Add*Usage methods
 * give a definition a usage only where it has none, and the text-parameter helpers turn text
 * alignments into parameters. The instance creators set the definition and geometry through
 * NewInstance, then choose a usage context or label placement. They finish with
 * CreateParametersOverrides, which must run after the definition is attached because it reads the
 * symbols the instance uses.
 */
using System.Collections.Generic;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Gis.ObjectModels.SymbolDefinition;
using Autodesk.Gis.UI.StyleEditor;

namespace Autodesk.Gis.UI.EnhancedStyleEditor
{
    /// <summary>
    /// The symbols and instances the editor's add commands make: new definitions are copies of the
    /// first standard symbol of their kind; an instance overrides every parameter of the
    /// definitions it draws with the parameter's default, so the editor shows and sets them all.
    /// </summary>
    public static class DefaultSymbolizations
    {
        public static SimpleSymbolDefinition CreatePointSymbol()
        {
            // The `as` cast yields null rather than throwing if the clone is another symbol type.
            return StandardSymbols.PointSymbols[0].Clone() as SimpleSymbolDefinition;
        }

        public static SimpleSymbolDefinition CreateLineSymbol()
        {
            return StandardSymbols.LineSymbols[0].Clone() as SimpleSymbolDefinition;
        }

        public static SimpleSymbolDefinition CreateAreaSymbol()
        {
            return StandardSymbols.AreaSymbols[0].Clone() as SimpleSymbolDefinition;
        }

        /// <summary>A rich text label symbol, all its text settings parameters.</summary>
        public static SimpleSymbolDefinition CreateRichTextSymbol()
        {
            return StandardSymbols.Label("Rich text", "'MTEXT'");
        }

        public static void AddPointUsage(SimpleSymbolDefinition definition)
        {
            // An existing usage is left as it is, so calling this again, or on a symbol that
            // already has a point usage, changes nothing; a null definition is ignored.
            if (definition == null || definition.PointUsage != null)
                return;
            PointUsage usage = new PointUsage();
            // Usage settings are expression strings: enumeration choices are quoted literals such
            // as 'FromAngle', and numbers are written bare.
            usage.AngleControl = "'FromAngle'";
            usage.Angle = "0";
            usage.OriginOffsetX = "0";
            usage.OriginOffsetY = "0";
            definition.PointUsage = usage;
        }

        public static void AddLineUsage(SimpleSymbolDefinition definition)
        {
            // As with the point usage, an existing line usage is kept, defaults and all.
            if (definition == null || definition.LineUsage != null)
                return;
            LineUsage usage = new LineUsage();
            usage.AngleControl = "'FromGeometry'";
            usage.UnitsControl = "'Absolute'";
            usage.VertexControl = "'OverlapWrap'";
            usage.Angle = "0";
            usage.StartOffset = "0";
            usage.EndOffset = "0";
            usage.Repeat = "10";
            definition.LineUsage = usage;
        }

        public static void AddAreaUsage(SimpleSymbolDefinition definition)
        {
            // A polygon instance gets the area context only when this usage exists (see
            // CreateInstance).
            if (definition == null || definition.AreaUsage != null)
                return;
            AreaUsage usage = new AreaUsage();
            usage.AngleControl = "'FromAngle'";
            usage.OriginControl = "'Global'";
            usage.ClippingControl = "'Clip'";
            usage.Angle = "0";
            usage.RepeatX = "1";
            usage.RepeatY = "1";
            definition.AreaUsage = usage;
        }

        /// <summary>
        /// The usage a label needs on the rule's geometry: labels stand at a point on points and
        /// areas, and follow the line on lines (a text label turns with the line, a symbol label
        /// stays upright). The simple symbols of a compound label each get it.
        /// </summary>
        public static void AddUsageForLabels(SymbolDefinitionBase definition, GeometryContextType geometry, bool isTextLabel)
        {
            // A simple definition is handled alone; anything else is treated as compound, and its
            // simple symbols are gathered with a null utility context.
            List<SimpleSymbolDefinition> simples = definition is SimpleSymbolDefinition
                ? new List<SimpleSymbolDefinition> { (SimpleSymbolDefinition)definition }
                : SymbolizationHelper.GetSimpleSymbols(null, definition as CompoundSymbolDefinition);
            foreach (SimpleSymbolDefinition simple in simples)
            {
                // On lines the line usage is added if it is missing, then its angle control and
                // repeat are overwritten even when the usage already existed. On every other
                // geometry only a point usage is added, and an existing one is left as it is.
                if (geometry == GeometryContextType.LineString)
                {
                    AddLineUsage(simple);
                    simple.LineUsage.AngleControl = isTextLabel ? "'FromGeometry'" : "'FromAngle'";
                    simple.LineUsage.Repeat = "0";
                }
                else
                {
                    AddPointUsage(simple);
                }
            }
        }

        /// <summary>
        /// The alignment helpers pass the data type's name as the description, for example
        /// "HorizontalAlignment".
        /// </summary>
        public static Parameter CreateParameter(string description, string identifier, DataType dataType, string defaultValue)
        {
            Parameter parameter = new Parameter();
            parameter.Identifier = identifier;
            parameter.DefaultValue = defaultValue;
            parameter.Description = description;
            parameter.DataType = dataType;
            return parameter;
        }

        /// <summary>The text's horizontal alignment becomes a parameter (centred by default).</summary>
        public static void AddHorizontalAlignmentParameter(SimpleSymbolDefinition definition)
        {
            AddTextParameter(definition, "HORIZONTALALIGNMENT", DataType.HorizontalAlignment, "'Center'",
                (text, value) => text.HorizontalAlignment = value);
        }

        /// <summary>The text's vertical alignment becomes a parameter (half line by default).</summary>
        public static void AddVerticalAlignmentParameter(SimpleSymbolDefinition definition)
        {
            AddTextParameter(definition, "VERTICALALIGNMENT", DataType.VerticalAlignment, "'Halfline'",
                (text, value) => text.VerticalAlignment = value);
        }

        /// <summary>
        /// Points each Text graphic's setting at "%identifier%" through setReference, then declares
        /// the parameter. Example: HORIZONTALALIGNMENT gives every text the value
        /// "%HORIZONTALALIGNMENT%".
        /// </summary>
        private static void AddTextParameter(SimpleSymbolDefinition definition, string identifier, DataType dataType,
            string defaultValue, System.Action<Text, string> setReference)
        {
            bool used = false;
            // With no graphics nothing changes, and no parameter definition is created.
            if (definition.Graphics == null)
                return;
            foreach (GraphicBase graphic in definition.Graphics.GraphicBases)
            {
                Text text = graphic as Text;
                if (text != null)
                {
                    setReference(text, "%" + identifier + "%");
                    used = true;
                }
            }
            // A symbol without any Text graphic gets no parameter, so no parameter is declared
            // that nothing references.
            if (!used)
                return;
            if (definition.ParameterDefinition == null)
                definition.ParameterDefinition = new ParameterDefinition();
            // An existing parameter with this identifier is kept, default untouched, so calling
            // this twice adds only one.
            foreach (Parameter existing in definition.ParameterDefinition.Parameters)
            {
                if (existing.Identifier == identifier)
                    return;
            }
            definition.ParameterDefinition.Parameters.Add(CreateParameter(dataType.ToString(), identifier, dataType, defaultValue));
        }

        public static SymbolInstance CreateInstance(SimpleSymbolDefinition definition, GeometryContextType geometry)
        {
            // Both instance creators share NewInstance, so the definition and geometry are set
            // before the overrides are built from them.
            SymbolInstance instance = NewInstance(definition, geometry);
            switch (geometry)
            {
                case GeometryContextType.Point:
                    instance.UsageContext = UsageContextType.Point;
                    break;
                case GeometryContextType.LineString:
                    instance.UsageContext = UsageContextType.Line;
                    break;
                case GeometryContextType.Polygon:
                    // A polygon uses the area context only when the definition carries an area
                    // usage; otherwise it is used in the line context. Any other geometry leaves
                    // the usage context unset here.
                    instance.UsageContext = definition.AreaUsage != null ? UsageContextType.Area : UsageContextType.Line;
                    break;
            }
            // This runs after NewInstance, because the overrides come from the symbols the
            // attached definition uses; a null utility context is passed.
            CreateParametersOverrides(null, instance);
            return instance;
        }

        /// <summary>
        /// A label: drawn last, kept clear of other labels, placed around a point (points and
        /// areas) or along the line.
        /// </summary>
        public static SymbolInstance CreateLabelInstance(SimpleSymbolDefinition definition, GeometryContextType geometry)
        {
            SymbolInstance instance = NewInstance(definition, geometry);
            // These flags are expression strings, so "true" is text rather than a boolean.
            instance.DrawLast = "true";
            instance.CheckExclusionRegion = "true";
            instance.AddToExclusionRegion = "true";
            // Lines get path labels, points the eight surrounding positions, and every other
            // geometry, such as polygons, the default algorithm.
            instance.PositioningAlgorithm = geometry == GeometryContextType.LineString ? "'PathLabels'"
                : geometry == GeometryContextType.Point ? "'EightSurrounding'" : "'Default'";
            CreateParametersOverrides(null, instance);
            return instance;
        }

        private static SymbolInstance NewInstance(SimpleSymbolDefinition definition, GeometryContextType geometry)
        {
            SymbolInstance instance = new SymbolInstance();
            instance.SimpleSymbolDefinition = definition;
            instance.GeometryContext = geometry;
            return instance;
        }

        /// <summary>
        /// Adds an override, set to the parameter's default, for each parameter of the symbols the
        /// instance draws that it does not override yet.
        /// </summary>
        public static void CreateParametersOverrides(IUtilityContext utilityContext, SymbolInstance instance)
        {
            // Overrides are matched by symbol name and parameter identifier, so an existing
            // override is kept whatever its value, and a second run adds nothing. Example: symbol
            // "A" has FILLCOLOR and LINECOLOR, and FILLCOLOR is already overridden; only a
            // LINECOLOR override is added, set to its default.
            OverrideCollection overrides = instance.ParameterOverrides.Overrides;
            foreach (SimpleSymbolDefinition definition in SymbolizationHelper.GetSymbolsUsedByInstance(utilityContext, instance))
            {
                // Used symbols without a parameter definition contribute no overrides.
                if (definition.ParameterDefinition == null)
                    continue;
                foreach (Parameter parameter in definition.ParameterDefinition.Parameters)
                {
                    bool exists = false;
                    foreach (Override o in overrides)
                    {
                        // Two used symbols with the same name share matches, so the second one's
                        // parameters with the same identifiers count as already overridden.
                        if (o.SymbolName == definition.Name && o.ParameterIdentifier == parameter.Identifier)
                            exists = true;
                    }
                    if (exists)
                        continue;
                    Override parameterOverride = new Override();
                    parameterOverride.SymbolName = definition.Name;
                    parameterOverride.ParameterIdentifier = parameter.Identifier;
                    // The override starts at the default, so the instance draws as the definition
                    // would until the editor changes the value.
                    parameterOverride.ParameterValue = parameter.DefaultValue;
                    overrides.Add(parameterOverride);
                }
            }
        }
    }
}
