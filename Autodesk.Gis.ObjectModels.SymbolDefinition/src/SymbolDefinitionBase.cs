using System;
using System.Xml;

namespace Autodesk.Gis.ObjectModels.SymbolDefinition
{
    /// <summary>
    /// Base of the symbol definitions that a layer definition's SymbolInstance and a watermark's
    /// Content embed. The parent writes the element (SimpleSymbolDefinition or
    /// CompoundSymbolDefinition) and the definition writes its children into it.
    /// </summary>
    public abstract partial class SymbolDefinitionBase
    {
        /// <summary>
        /// The children are kept as markup and written back unchanged, as the sibling models keep
        /// ExtendedData1.
        /// </summary>
        private string _Content;

        public SymbolDefinitionBase(XmlNode node)
        {
            _Content = node.InnerXml;
        }

        /// <summary>
        /// Parents hook this to forward changes up their own tree.
        /// </summary>
        public event EventHandler ModelChanged;

        public virtual void AddToDom(XmlDocument doc, XmlElement node)
        {
            if (_Content != "")
                node.InnerXml = _Content;
        }

        public abstract SymbolDefinitionBase Clone();
    }
}
