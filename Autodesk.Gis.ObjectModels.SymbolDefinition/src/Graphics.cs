/*
 * Models the drawing part of a simple symbol as element nodes. Graphics keeps an ordered list of
 * graphic items and turns each child element named Path, Image or Text into the matching subclass
 * through CreateItem; any other name gives null. Every graphic class reads and writes its values
 * as text through the inherited GetText and SetText under an element name, and states the sequence
 * of those names in ChildOrder. Text also holds a TextFrame node, which CreateChild builds for a
 * Frame element and which the Frame property reads and replaces through GetNode and SetNode.
 */
using System.Collections;
using System.Collections.Generic;
using System.Xml;
using Autodesk.Gis.ObjectModels.SymbolDefinition.ElementNodes;

namespace Autodesk.Gis.ObjectModels.SymbolDefinition
{
    /// <summary>The graphics of a simple symbol: paths, images and texts, drawn in their order.</summary>
    public class Graphics : ElementNode
    {
        /// <summary>
        /// The one name listed is GraphicBase, the same string ItemsName returns, while the items
        /// themselves arrive as Path, Image or Text elements.
        /// </summary>
        private static readonly string[] _Order = { "GraphicBase" };

        public Graphics()
        {
        }

        public Graphics(XmlNode node) : base(node)
        {
        }

        /// <summary>
        /// The list is created empty with the object and has no setter, so callers add to or remove
        /// from this one instance and cannot swap in another list.
        /// </summary>
        public List<GraphicBase> GraphicBases { get; } = new List<GraphicBase>();

        protected override string[] ChildOrder { get { return _Order; } }
        /// <summary>
        /// Returns the same list object as GraphicBases, so the base class and callers see the same
        /// items.
        /// </summary>
        protected override IList Items { get { return GraphicBases; } }
        protected override string ItemsName { get { return "GraphicBase"; } }

        /// <summary>
        /// Switching on LocalName ignores any namespace prefix, but the match is case-sensitive:
        /// "path" or "TEXT" falls through to null.
        /// </summary>
        protected override ElementNode CreateItem(XmlElement elem)
        {
            switch (elem.LocalName)
            {
                case "Path": return new Path(elem);
                case "Image": return new Image(elem);
                case "Text": return new Text(elem);
            }
            return null;
        }
    }

    /// <summary>A graphic element (Path, Image or Text; the element is named after the class).</summary>
    public abstract class GraphicBase : ElementNode
    {
        protected GraphicBase()
        {
        }

        protected GraphicBase(XmlNode node) : base(node)
        {
        }

        /// <summary>
        /// Defined once here for all three graphic kinds; the ChildOrder arrays of Path, Image and
        /// Text each list ResizeControl first.
        /// </summary>
        public string ResizeControl
        {
            get { return GetText("ResizeControl"); }
            set { SetText("ResizeControl", value); }
        }
    }

    public class Path : GraphicBase
    {
        /// <summary>
        /// Starts with ResizeControl from GraphicBase, then Geometry, then the fill and line
        /// settings in the order given.
        /// </summary>
        private static readonly string[] _Order = { "ResizeControl", "Geometry", "FillColor", "LineColor", "LineWeight", "LineWeightScalable", "LineCap", "LineJoin", "LineMiterLimit", "ScaleX", "ScaleY" };

        public Path()
        {
        }

        public Path(XmlNode node) : base(node)
        {
        }

        protected override string[] ChildOrder { get { return _Order; } }

        /// <summary>The outline as path commands (M, L, A, H, V, Z ...).</summary>
        public string Geometry { get { return GetText("Geometry"); } set { SetText("Geometry", value); } }
        public string FillColor { get { return GetText("FillColor"); } set { SetText("FillColor", value); } }
        public string LineColor { get { return GetText("LineColor"); } set { SetText("LineColor", value); } }
        /// <summary>
        /// The line settings are typed as string, so no number is parsed or range-checked here; a
        /// parameter reference such as %Weight% can be passed as readily as 0.5.
        /// </summary>
        public string LineWeight { get { return GetText("LineWeight"); } set { SetText("LineWeight", value); } }
        public string LineWeightScalable { get { return GetText("LineWeightScalable"); } set { SetText("LineWeightScalable", value); } }
        public string LineCap { get { return GetText("LineCap"); } set { SetText("LineCap", value); } }
        public string LineJoin { get { return GetText("LineJoin"); } set { SetText("LineJoin", value); } }
        public string LineMiterLimit { get { return GetText("LineMiterLimit"); } set { SetText("LineMiterLimit", value); } }
    }

    public class Image : GraphicBase
    {
        /// <summary>
        /// ResizeControl comes first, then Content, then the size, angle and position values.
        /// </summary>
        private static readonly string[] _Order = { "ResizeControl", "Content", "Reference", "SizeX", "SizeY", "SizeScalable", "Angle", "PositionX", "PositionY" };

        public Image()
        {
        }

        public Image(XmlNode node) : base(node)
        {
        }

        protected override string[] ChildOrder { get { return _Order; } }

        /// <summary>The image's bytes in base 64 (an image not in the library).</summary>
        public string Content { get { return GetText("Content"); } set { SetText("Content", value); } }
        /// <summary>
        /// Size, angle and position are plain strings like every other value here, so no unit
        /// conversion or numeric check happens in this class.
        /// </summary>
        public string SizeX { get { return GetText("SizeX"); } set { SetText("SizeX", value); } }
        public string SizeY { get { return GetText("SizeY"); } set { SetText("SizeY", value); } }
        public string SizeScalable { get { return GetText("SizeScalable"); } set { SetText("SizeScalable", value); } }
        public string Angle { get { return GetText("Angle"); } set { SetText("Angle", value); } }
        public string PositionX { get { return GetText("PositionX"); } set { SetText("PositionX", value); } }
        public string PositionY { get { return GetText("PositionY"); } set { SetText("PositionY", value); } }
    }

    public class Text : GraphicBase
    {
        /// <summary>
        /// Twenty-two names; Frame, between GhostColor and Markup, is the only one backed by a node
        /// object rather than text.
        /// </summary>
        private static readonly string[] _Order = { "ResizeControl", "Content", "FontName", "Bold", "Italic", "Underlined", "Overlined", "ObliqueAngle", "TrackSpacing", "Height", "HeightScalable", "Angle", "PositionX", "PositionY", "HorizontalAlignment", "VerticalAlignment", "Justification", "LineSpacing", "TextColor", "GhostColor", "Frame", "Markup" };

        public Text()
        {
        }

        public Text(XmlNode node) : base(node)
        {
        }

        protected override string[] ChildOrder { get { return _Order; } }

        /// <summary>
        /// Only a Frame element becomes a node; every other child name, Content and Markup
        /// included, gives null.
        /// </summary>
        protected override ElementNode CreateChild(XmlElement elem)
        {
            return elem.LocalName == "Frame" ? new TextFrame(elem) : null;
        }

        public string Content { get { return GetText("Content"); } set { SetText("Content", value); } }
        public string FontName { get { return GetText("FontName"); } set { SetText("FontName", value); } }
        /// <summary>
        /// Bold, Italic, Underlined and Overlined are strings rather than bool, so whatever text is
        /// given is passed to SetText unchanged.
        /// </summary>
        public string Bold { get { return GetText("Bold"); } set { SetText("Bold", value); } }
        public string Italic { get { return GetText("Italic"); } set { SetText("Italic", value); } }
        public string Underlined { get { return GetText("Underlined"); } set { SetText("Underlined", value); } }
        public string Overlined { get { return GetText("Overlined"); } set { SetText("Overlined", value); } }
        public string ObliqueAngle { get { return GetText("ObliqueAngle"); } set { SetText("ObliqueAngle", value); } }
        public string TrackSpacing { get { return GetText("TrackSpacing"); } set { SetText("TrackSpacing", value); } }
        public string Height { get { return GetText("Height"); } set { SetText("Height", value); } }
        public string HeightScalable { get { return GetText("HeightScalable"); } set { SetText("HeightScalable", value); } }
        public string Angle { get { return GetText("Angle"); } set { SetText("Angle", value); } }
        public string PositionX { get { return GetText("PositionX"); } set { SetText("PositionX", value); } }
        public string PositionY { get { return GetText("PositionY"); } set { SetText("PositionY", value); } }
        public string HorizontalAlignment { get { return GetText("HorizontalAlignment"); } set { SetText("HorizontalAlignment", value); } }
        public string VerticalAlignment { get { return GetText("VerticalAlignment"); } set { SetText("VerticalAlignment", value); } }
        public string Justification { get { return GetText("Justification"); } set { SetText("Justification", value); } }
        public string LineSpacing { get { return GetText("LineSpacing"); } set { SetText("LineSpacing", value); } }
        public string TextColor { get { return GetText("TextColor"); } set { SetText("TextColor", value); } }
        public string GhostColor { get { return GetText("GhostColor"); } set { SetText("GhostColor", value); } }
        public string Markup { get { return GetText("Markup"); } set { SetText("Markup", value); } }

        /// <summary>
        /// GetNode asks for TextFrame under the same Frame name CreateChild checks, so renaming one
        /// without the other breaks the link between them.
        /// </summary>
        public TextFrame Frame
        {
            get { return GetNode<TextFrame>("Frame"); }
            set { SetNode("Frame", value); }
        }
    }

    /// <summary>The frame drawn around a text.</summary>
    public class TextFrame : ElementNode
    {
        /// <summary>
        /// A TextFrame keeps four values, colours first and then the offsets, each read and written
        /// as text.
        /// </summary>
        private static readonly string[] _Order = { "LineColor", "FillColor", "OffsetX", "OffsetY" };

        public TextFrame()
        {
        }

        public TextFrame(XmlNode node) : base(node)
        {
        }

        protected override string[] ChildOrder { get { return _Order; } }

        public string LineColor { get { return GetText("LineColor"); } set { SetText("LineColor", value); } }
        public string FillColor { get { return GetText("FillColor"); } set { SetText("FillColor", value); } }
        public string OffsetX { get { return GetText("OffsetX"); } set { SetText("OffsetX", value); } }
        public string OffsetY { get { return GetText("OffsetY"); } set { SetText("OffsetY", value); } }
    }
}
