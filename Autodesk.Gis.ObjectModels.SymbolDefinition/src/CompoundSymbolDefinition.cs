/*
 * Models a compound symbol as a list of SimpleSymbol nodes on top of ElementNode's child
 * bookkeeping. While the base constructor reads an element, CreateItem turns each SimpleSymbol
 * child into a node that goes into SimpleSymbols, and ItemsName with ChildOrder fix where that
 * list is written back. A SimpleSymbol keeps an inline SymbolDefinition as a node and ResourceId
 * and RenderingPass as text. Clone writes the whole tree into a fresh document and reads it back.
 */
using System.Collections;
using System.Collections.Generic;
using System.Xml;
using Autodesk.Gis.ObjectModels.SymbolDefinition.ElementNodes;

namespace Autodesk.Gis.ObjectModels.SymbolDefinition
{
    public class CompoundSymbolDefinition : SymbolDefinitionBase
    {
        /// <summary>
        /// Place ranks new children by this array, so a symbol list added to an empty definition is
        /// written after Name and Description and before ExtendedData1.
        /// </summary>
        private static readonly string[] _Order = { "Name", "Description", "SimpleSymbol", "ExtendedData1" };

        public CompoundSymbolDefinition(XmlNode node) : base(node)
        {
        }

        public CompoundSymbolDefinition()
        {
        }

        /// <summary>The symbols drawn, in their order.</summary>
        public List<SimpleSymbol> SimpleSymbols { get; } = new List<SimpleSymbol>();

        protected override string[] ChildOrder { get { return _Order; } }
        protected override IList Items { get { return SimpleSymbols; } }
        protected override string ItemsName { get { return "SimpleSymbol"; } }

        protected override ElementNode CreateItem(XmlElement elem)
        {
            // Any other element gets null here and falls to CreateChild, which keeps it as text or
            // as read.
            return elem.LocalName == "SimpleSymbol" ? new SimpleSymbol(elem) : null;
        }

        /// <summary>
        /// The copy is rebuilt from markup, so it shares no nodes with this one and none of its
        /// ModelChanged handlers.
        /// </summary>
        public override SymbolDefinitionBase Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement elem = doc.CreateElement("CompoundSymbolDefinition", "");
            doc.AppendChild(elem);
            AddToDom(doc, elem);
            return new CompoundSymbolDefinition(elem);
        }
    }

    /// <summary>A symbol of a compound symbol: an inline definition (SymbolDefinition) or a library one (ResourceId).</summary>
    public class SimpleSymbol : ElementNode
    {
        private static readonly string[] _Order = { "SymbolDefinition", "ResourceId", "RenderingPass", "ExtendedData1" };

        public SimpleSymbol()
        {
        }

        public SimpleSymbol(XmlNode node) : base(node)
        {
        }

        protected override string[] ChildOrder { get { return _Order; } }

        protected override ElementNode CreateChild(XmlElement elem)
        {
            // Only an inline SymbolDefinition becomes a node, and its changes bubble up through
            // ModelChanged; ResourceId and RenderingPass stay plain text.
            return elem.LocalName == "SymbolDefinition" ? new SimpleSymbolDefinition(elem) : null;
        }

        public SimpleSymbolDefinition SimpleSymbolDefinition
        {
            get { return GetNode<SimpleSymbolDefinition>("SymbolDefinition"); }
            // Setting null removes the SymbolDefinition element; a new one is placed before
            // ResourceId by _Order.
            set { SetNode("SymbolDefinition", value); }
        }

        public string ResourceId
        {
            get { return GetText("ResourceId"); }
            // A null or empty id removes the element, and the getter gives "" when it is absent.
            set { SetText("ResourceId", value); }
        }

        public string RenderingPass
        {
            get { return GetText("RenderingPass"); }
            set { SetText("RenderingPass", value); }
        }
    }
}
