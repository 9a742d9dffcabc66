using System.Xml;

namespace Autodesk.Gis.ObjectModels.SymbolDefinition
{
    public class CompoundSymbolDefinition : SymbolDefinitionBase
    {
        public CompoundSymbolDefinition(XmlNode node) : base(node)
        {
        }

        public override SymbolDefinitionBase Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement elem = doc.CreateElement("CompoundSymbolDefinition", "");
            doc.AppendChild(elem);
            AddToDom(doc, elem);
            return new CompoundSymbolDefinition(elem);
        }
    }
}
