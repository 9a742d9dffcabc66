/*
 * Holds a watermark's single symbol definition and converts it to and from XML. The XML
 * constructor scans the child elements and builds a simple or compound definition for each one it
 * recognizes, so if both kinds appear, the later sibling wins. AddToDom writes the current
 * definition back as one child element whose name comes from the definition's runtime type name.
 * Clone writes the object into a fresh document and parses it back, so the copy gets newly
 * constructed children rather than shared references.
 */
using System;
using System.Xml;
using symbolDefns = Autodesk.Gis.ObjectModels.SymbolDefinition;

namespace Autodesk.Gis.ObjectModels.WatermarkDefinition
{
    public class Content : WatermarkDefinitionObject
    {
        #region Public members

        public Content()
        {
        }

        public Content(XmlNode node)
            : base(node)
        {
            for (XmlNode childNode = node.FirstChild;
                 childNode != null;
                 childNode = childNode.NextSibling)
            {
                // Child elements with any other name fall through and are ignored.
                switch (childNode.Name)
                {
                    case "SimpleSymbolDefinition":
                        CreateSimpleSymbolDefinition(childNode);
                        break;
                    case "CompoundSymbolDefinition":
                        CreateCompoundSymbolDefinition(childNode);
                        break;
                }
            }
        }

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            AddSymbolDefinitionBaseToDom(doc, node);
        }
 
        public override WatermarkDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement elem = doc.CreateElement("Content", "");

            doc.AppendChild(elem);
            AddToDom(doc, elem);

            return new Content(elem);
        }

        #region SymbolDefinitionBase
        symbolDefns.SymbolDefinitionBase _SymbolDefinitionBase;

        public symbolDefns.SymbolDefinitionBase SymbolDefinitionBase
        {
            get
            {
                return _SymbolDefinitionBase;
            }
            set
            {
                // The old definition is detached before it is replaced, so a discarded child stops
                // forwarding its ModelChanged events here; the new one is attached afterwards, and
                // the property notice fires even when the same instance is assigned again.
                if (SymbolDefinitionBase != null)
                {
                    SymbolDefinitionBase.ModelChanged -= OnChildModelChanged;
                }
                _SymbolDefinitionBase = value;
                OnPropertyChanged("SymbolDefinitionBase");
                if (SymbolDefinitionBase != null)
                {
                    SymbolDefinitionBase.ModelChanged += OnChildModelChanged;
                }
            }
        }

        void AddSymbolDefinitionBaseToDom(XmlDocument doc, XmlElement parent)
        {
            if (SymbolDefinitionBase != null)
            {
                string className = SymbolDefinitionBase.ToString();
                // For example, "A.B.SimpleSymbolDefinition" has its last dot at index 3, so
                // Substring(4) leaves "SimpleSymbolDefinition"; a string with no dot gives
                // LastIndexOf -1 and keeps the whole string.
                className = className.Substring(1 + className.LastIndexOf(".")); // Remove namespace name

                string childNodeName = "";
                switch (className)
                {
                    case "SimpleSymbolDefinition":
                        childNodeName = "SimpleSymbolDefinition";
                        break;
                    case "CompoundSymbolDefinition":
                        childNodeName = "CompoundSymbolDefinition";
                        break;
                }
                XmlElement elem = doc.CreateElement(childNodeName, "");
                parent.AppendChild(elem);
                SymbolDefinitionBase.AddToDom(doc, elem);
            }
        }
    
        void CreateSimpleSymbolDefinition(XmlNode node)
        {
            SymbolDefinitionBase = new symbolDefns.SimpleSymbolDefinition(node);
        }

        void CreateCompoundSymbolDefinition(XmlNode node)
        {
            SymbolDefinitionBase = new symbolDefns.CompoundSymbolDefinition(node);
        }
        #endregion

        #endregion
    }
}
