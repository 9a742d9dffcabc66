/*
 * Defines a simple symbol. CreateChild builds Graphics, PointUsage, LineUsage, AreaUsage and
 * ParameterDefinition nodes for child elements of those names and gives null for any other name.
 * The typed properties reach the same nodes through GetNode and SetNode under the same names.
 * Clone copies the definition by writing it into a fresh XML document and reading a new definition
 * back from that element.
 */
using System.Xml;
using Autodesk.Gis.ObjectModels.SymbolDefinition.ElementNodes;

namespace Autodesk.Gis.ObjectModels.SymbolDefinition
{
    public class SimpleSymbolDefinition : SymbolDefinitionBase
    {
        /// <summary>
        /// Name and Description belong to SymbolDefinitionBase. ResizeBox and ExtendedData1 are
        /// listed here, but CreateChild builds no node for them.
        /// </summary>
        private static readonly string[] _Order = { "Name", "Description", "Graphics", "ResizeBox", "PointUsage", "LineUsage", "AreaUsage", "ParameterDefinition", "ExtendedData1" };

        public SimpleSymbolDefinition(XmlNode node) : base(node)
        {
        }

        public SimpleSymbolDefinition()
        {
        }

        protected override string[] ChildOrder { get { return _Order; } }

        protected override ElementNode CreateChild(XmlElement elem)
        {
            // Each case name must match the name its typed property below passes to GetNode and
            // SetNode.
            switch (elem.LocalName)
            {
                case "Graphics": return new Graphics(elem);
                case "PointUsage": return new PointUsage(elem);
                case "LineUsage": return new LineUsage(elem);
                case "AreaUsage": return new AreaUsage(elem);
                case "ParameterDefinition": return new ParameterDefinition(elem);
            }
            return null;
        }

        public Graphics Graphics
        {
            get { return GetNode<Graphics>("Graphics"); }
            set { SetNode("Graphics", value); }
        }

        public PointUsage PointUsage
        {
            get { return GetNode<PointUsage>("PointUsage"); }
            set { SetNode("PointUsage", value); }
        }

        public LineUsage LineUsage
        {
            get { return GetNode<LineUsage>("LineUsage"); }
            set { SetNode("LineUsage", value); }
        }

        public AreaUsage AreaUsage
        {
            get { return GetNode<AreaUsage>("AreaUsage"); }
            set { SetNode("AreaUsage", value); }
        }

        public ParameterDefinition ParameterDefinition
        {
            get { return GetNode<ParameterDefinition>("ParameterDefinition"); }
            set { SetNode("ParameterDefinition", value); }
        }

        public override SymbolDefinitionBase Clone()
        {
            XmlDocument doc = new XmlDocument();
            // The new root element is named SimpleSymbolDefinition with the empty namespace URI
            // and is made the document element before AddToDom writes into it.
            XmlElement elem = doc.CreateElement("SimpleSymbolDefinition", "");
            doc.AppendChild(elem);
            AddToDom(doc, elem);
            // The copy is built from the element just written, so it is read back from XML rather
            // than assigned field by field from this object.
            return new SimpleSymbolDefinition(elem);
        }
    }
}
