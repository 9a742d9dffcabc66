/*
 * Models a simple symbol's parameter list. ParameterDefinition keeps Parameter items in its
 * Parameters list and builds one for each child element whose local name is Parameter, giving null
 * for any other name. Each Parameter stores its fields as text through GetText and SetText;
 * DataType alone converts between the stored text and the DataType enum.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml;
using Autodesk.Gis.ObjectModels.SymbolDefinition.ElementNodes;

namespace Autodesk.Gis.ObjectModels.SymbolDefinition
{
    /// <summary>The parameters a simple symbol's values name as %Identifier%.</summary>
    public class ParameterDefinition : ElementNode
    {
        private static readonly string[] _Order = { "Parameter" };

        public ParameterDefinition()
        {
        }

        public ParameterDefinition(XmlNode node) : base(node)
        {
        }

        /// <summary>
        /// Created empty with the object and without a setter, and handed to the base class as
        /// Items, so both work on this one list.
        /// </summary>
        public List<Parameter> Parameters { get; } = new List<Parameter>();

        protected override string[] ChildOrder { get { return _Order; } }
        protected override IList Items { get { return Parameters; } }
        protected override string ItemsName { get { return "Parameter"; } }

        protected override ElementNode CreateItem(XmlElement elem)
        {
            // Case-sensitive: a child named "parameter" gives null.
            return elem.LocalName == "Parameter" ? new Parameter(elem) : null;
        }
    }

    public class Parameter : ElementNode
    {
        private static readonly string[] _Order = { "Identifier", "DefaultValue", "DisplayName", "Description", "DataType" };

        public Parameter()
        {
        }

        public Parameter(XmlNode node) : base(node)
        {
        }

        protected override string[] ChildOrder { get { return _Order; } }

        public string Identifier { get { return GetText("Identifier"); } set { SetText("Identifier", value); } }
        public string DefaultValue { get { return GetText("DefaultValue"); } set { SetText("DefaultValue", value); } }
        public string DisplayName { get { return GetText("DisplayName"); } set { SetText("DisplayName", value); } }
        public string Description { get { return GetText("Description"); } set { SetText("Description", value); } }

        /// <summary>The kind of value; a parameter without one is a String.</summary>
        public DataType DataType
        {
            // Enum.TryParse here is case-sensitive. Stored "Color" gives DataType.Color, while
            // "color" or a missing value fails and gives String. Numbers parse too, so "3" gives
            // Real.
            get
            {
                DataType type;
                return Enum.TryParse(GetText("DataType"), out type) ? type : DataType.String;
            }
            // Writes the member name, so Angle is stored as "Angle". A value outside the enum,
            // such as (DataType)99, is written as "99", which TryParse reads back as 99 rather
            // than String.
            set { SetText("DataType", value.ToString()); }
        }
    }

    /// <summary>The kinds of a parameter's value (written by name).</summary>
    public enum DataType
    {
        /// <summary>
        /// Numeric values follow declaration order (String 0, Boolean 1, Integer 2, Real 3), so
        /// inserting a member changes what a stored number parses to.
        /// </summary>
        String, Boolean, Integer, Real, Double, DateTime, Blob, Color, Angle, FillColor, LineColor, LineWeight,
        Content, Markup, FontName, Bold, Italic, Underlined, Overlined, ObliqueAngle, TrackSpacing, FontHeight,
        HorizontalAlignment, VerticalAlignment, Justification, LineSpacing, TextColor, GhostColor,
        FrameLineColor, FrameFillColor, StartOffset, EndOffset, RepeatX, RepeatY
    }

    /// <summary>The justifications of a text's lines (written by name).</summary>
    public enum Justification
    {
        Left, Center, Right, Justified, FromAlignment, DefaultJustification
    }
}
