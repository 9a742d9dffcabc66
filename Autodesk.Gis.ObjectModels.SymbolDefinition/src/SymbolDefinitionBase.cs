using System;
using System.Xml;
using Autodesk.Gis.ObjectModels.SymbolDefinition.ElementNodes;

namespace Autodesk.Gis.ObjectModels.SymbolDefinition
{
    /// <summary>
    /// Base of the symbol definitions that a layer definition's SymbolInstance and a watermark's
    /// Content embed. The parent writes the element (SimpleSymbolDefinition or
    /// CompoundSymbolDefinition) and the definition writes its children into it.
    /// </summary>
    public abstract partial class SymbolDefinitionBase : ElementNode
    {
        /// <summary>
        /// The children are read into the object model (ElementNode); what it does not model is
        /// written back as read, as the sibling models keep ExtendedData1.
        /// </summary>
        public SymbolDefinitionBase(XmlNode node) : base(node)
        {
        }

        protected SymbolDefinitionBase()
        {
        }

        public string Name
        {
            get { return GetText("Name"); }
            set { SetText("Name", value); }
        }

        public string Description
        {
            get { return GetText("Description"); }
            set { SetText("Description", value); }
        }

        public abstract SymbolDefinitionBase Clone();
    }
}
