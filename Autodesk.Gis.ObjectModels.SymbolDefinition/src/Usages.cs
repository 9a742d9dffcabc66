/*
 * Models the three ways a simple symbol is placed: at a point, along a line and over an area. Each
 * class is a flat element node. Its values are read and written as text through GetText and
 * SetText under their element names, and ChildOrder gives the sequence of those names. The three
 * classes share the names AngleControl and Angle, but each keeps them in its own node with its own
 * order.
 */
using System.Xml;
using Autodesk.Gis.ObjectModels.SymbolDefinition.ElementNodes;

namespace Autodesk.Gis.ObjectModels.SymbolDefinition
{
    /// <summary>How a simple symbol is drawn at a point.</summary>
    public class PointUsage : ElementNode
    {
        /// <summary>
        /// AngleControl comes first and the origin offsets last.
        /// </summary>
        private static readonly string[] _Order = { "AngleControl", "Angle", "OriginOffsetX", "OriginOffsetY" };

        public PointUsage()
        {
        }

        public PointUsage(XmlNode node) : base(node)
        {
        }

        protected override string[] ChildOrder { get { return _Order; } }

        /// <summary>
        /// Every value here is a string, so an angle or offset is stored as given, with no parsing
        /// or check of its range.
        /// </summary>
        public string AngleControl { get { return GetText("AngleControl"); } set { SetText("AngleControl", value); } }
        public string Angle { get { return GetText("Angle"); } set { SetText("Angle", value); } }
        public string OriginOffsetX { get { return GetText("OriginOffsetX"); } set { SetText("OriginOffsetX", value); } }
        public string OriginOffsetY { get { return GetText("OriginOffsetY"); } set { SetText("OriginOffsetY", value); } }
    }

    /// <summary>How a simple symbol is drawn along a line.</summary>
    public class LineUsage : ElementNode
    {
        /// <summary>
        /// The three control settings come first, then Angle, the offsets and Repeat, then the
        /// vertex settings and DefaultPath.
        /// </summary>
        private static readonly string[] _Order = { "AngleControl", "UnitsControl", "VertexControl", "Angle", "StartOffset", "EndOffset", "Repeat", "VertexAngleLimit", "VertexJoin", "VertexMiterLimit", "DefaultPath" };

        public LineUsage()
        {
        }

        public LineUsage(XmlNode node) : base(node)
        {
        }

        protected override string[] ChildOrder { get { return _Order; } }

        public string AngleControl { get { return GetText("AngleControl"); } set { SetText("AngleControl", value); } }
        public string UnitsControl { get { return GetText("UnitsControl"); } set { SetText("UnitsControl", value); } }
        public string VertexControl { get { return GetText("VertexControl"); } set { SetText("VertexControl", value); } }
        public string Angle { get { return GetText("Angle"); } set { SetText("Angle", value); } }
        /// <summary>
        /// StartOffset and EndOffset have the same names as members of the DataType enum, as
        /// RepeatX and RepeatY in AreaUsage do.
        /// </summary>
        public string StartOffset { get { return GetText("StartOffset"); } set { SetText("StartOffset", value); } }
        public string EndOffset { get { return GetText("EndOffset"); } set { SetText("EndOffset", value); } }
        public string Repeat { get { return GetText("Repeat"); } set { SetText("Repeat", value); } }
    }

    /// <summary>How a simple symbol fills an area.</summary>
    public class AreaUsage : ElementNode
    {
        /// <summary>
        /// The three control settings come first, then Angle, the origin, the repeat distances and
        /// BufferWidth.
        /// </summary>
        private static readonly string[] _Order = { "AngleControl", "OriginControl", "ClippingControl", "Angle", "OriginX", "OriginY", "RepeatX", "RepeatY", "BufferWidth" };

        public AreaUsage()
        {
        }

        public AreaUsage(XmlNode node) : base(node)
        {
        }

        protected override string[] ChildOrder { get { return _Order; } }

        public string AngleControl { get { return GetText("AngleControl"); } set { SetText("AngleControl", value); } }
        public string OriginControl { get { return GetText("OriginControl"); } set { SetText("OriginControl", value); } }
        public string ClippingControl { get { return GetText("ClippingControl"); } set { SetText("ClippingControl", value); } }
        public string Angle { get { return GetText("Angle"); } set { SetText("Angle", value); } }
        /// <summary>
        /// Repeat distances are kept as text, so a zero, a negative value or a parameter reference
        /// is passed to SetText unchanged.
        /// </summary>
        public string RepeatX { get { return GetText("RepeatX"); } set { SetText("RepeatX", value); } }
        public string RepeatY { get { return GetText("RepeatY"); } set { SetText("RepeatY", value); } }
    }
}
