using System.Xml;

namespace Autodesk.Gis.ObjectModels.SymbolDefinition
{
    public abstract partial class SymbolDefinitionBase
    {
        /// <summary>
        /// The definition as a document of its own: its element (SimpleSymbolDefinition or
        /// CompoundSymbolDefinition, the class's name) with the children it holds.
        /// </summary>
        public string ToXml()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement elem = doc.CreateElement(GetType().Name, "");
            doc.AppendChild(elem);
            AddToDom(doc, elem);
            return doc.OuterXml;
        }
    }
}
