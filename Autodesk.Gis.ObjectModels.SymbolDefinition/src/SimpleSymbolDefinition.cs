using System.Xml;

namespace Autodesk.Gis.ObjectModels.SymbolDefinition
{
    public class SimpleSymbolDefinition : SymbolDefinitionBase
    {
        public SimpleSymbolDefinition(XmlNode node) : base(node)
        {
        }

        public override SymbolDefinitionBase Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement elem = doc.CreateElement("SimpleSymbolDefinition", "");
            doc.AppendChild(elem);
            AddToDom(doc, elem);
            return new SimpleSymbolDefinition(elem);
        }
    }
}
