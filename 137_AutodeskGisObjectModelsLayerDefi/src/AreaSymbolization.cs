/*
 * Area symbolization adds nothing of its own to Symbolization: reading and writing both defer to
 * the base class. Clone makes its copy by writing into a fresh XML document and parsing that
 * element back.
 */
using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class AreaSymbolization : Symbolization
    {
        public AreaSymbolization() { }

        public AreaSymbolization(XmlNode node) : base(node) 
        {
        }

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            base.AddToDom(doc, node);
        }

        public override LayerDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement node = doc.CreateElement("AreaSymbolization", "");
            doc.AppendChild(node);
            this.AddToDom(doc, node);
            return new AreaSymbolization(node);
        }
    }
}
