/*
 * Holds the settings of a block-based point symbol and turns them into XML and back. The XmlNode
 * constructor first lets the Symbol base read the shared sizing and placement elements, then reads
 * the five block-specific children itself. AddToDom writes in the same order, base fields first,
 * so output from one instance can be fed back to the constructor. Clone relies on that round trip:
 * it serializes into a throwaway document and parses the result into a new instance. Every setter
 * raises PropertyChanged and ModelChanged through OnPropertyChanged.
 */
using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    /// <summary>
    /// Inside a PointSymbolization this type is written and read under a "Block" element.
    /// </summary>
    public class BlockSymbol : Symbol
    {
        #region init
        public BlockSymbol()
        {
        }

        /// <summary>
        /// This constructor take an XmlNode as an argument and it builds 
        /// object from an XmlNode.  
        /// </summary>
        /// <param name="node">XmlNode</param>
        public BlockSymbol(XmlNode node)
            : base(node)
        {
            // The base constructor has already walked these same children for the Symbol elements,
            // so this loop only matches the block-specific names. Any other name is skipped. If an
            // element appears twice, the later one wins because each Create call simply overwrites
            // the property.
            for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch (child.Name)
                {
                    case "DrawingName":
                        CreateDrawingName(child);
                        break;
                    case "BlockName":
                        CreateBlockName(child);
                        break;
                    case "BlockColor":
                        CreateBlockColor(child);
                        break;
                    case "LayerColor":
                        CreateLayerColor(child);
                        break;
                    // ExtendedData1 is read as markup rather than text, so nested elements survive
                    // the round trip unchanged.
                    case "ExtendedData1":
                        CreateExtendedData1(child);
                        break;
                }
            }
        }
        #endregion
        /// <param name="doc">the XmlDocument being constructed </param>
        /// <param name="node">the parent element to add to</param>
        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            // Base Class
            base.AddToDom(doc, node);
            // These come after the base elements and in a fixed order, whatever order the input
            // used.
            AddDrawingNameToDom(doc, node, "DrawingName");
            AddBlockNameToDom(doc, node, "BlockName");
            AddBlockColorToDom(doc, node, "BlockColor");
            AddLayerColorToDom(doc, node, "LayerColor");
            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        /// <summary>
        /// override clone method
        /// </summary>
        public override LayerDefinitionObject Clone()
        {
            // The root element's name does not matter here, because the constructor only looks at
            // its children.
            XmlDocument doc = new XmlDocument();
            XmlElement documentElement = doc.CreateElement("BlockSymbol", "");
            doc.AppendChild(documentElement);

            this.AddToDom(doc, documentElement);

            // The copy shares no event subscribers with this object, since it is a freshly
            // constructed instance.
            return new BlockSymbol(documentElement);
        }

        // DrawingName
        #region DrawingName
        private string _DrawingName_Default = "";
        /// <summary>
        /// Each property has a default, a backing value and a required flag. A required property is
        /// always written. An optional one is written only when it differs from its default.
        /// </summary>
        private string _DrawingName = "";
        private bool _DrawingName_Required = true;

        public string DrawingName
        {
            get
            {
                return _DrawingName;
            }
            set
            {
                _DrawingName = value;
                OnPropertyChanged("DrawingName");
            }
        }

        private void AddDrawingNameToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // DrawingName is required, so an empty value still produces an empty DrawingName
            // element. BlockName below follows the same rule.
            if (_DrawingName_Required || _DrawingName != (_DrawingName_Default))
            {
                XmlElement child = doc.CreateElement(name, "");
                child.InnerText = _DrawingName;
                parent.AppendChild(child);
            }
        }

        private void CreateDrawingName(XmlNode node)
        {
            {
                this.DrawingName = node.InnerText;
            }
        }
        #endregion

        // BlockName
        #region BlockName
        private string _BlockName_Default = "";
        private string _BlockName = "";
        private bool _BlockName_Required = true;

        public string BlockName
        {
            get
            {
                return _BlockName;
            }
            set
            {
                _BlockName = value;
                OnPropertyChanged("BlockName");
            }
        }

        private void AddBlockNameToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_BlockName_Required || _BlockName != (_BlockName_Default))
            {
                XmlElement child = doc.CreateElement(name, "");
                child.InnerText = _BlockName;
                parent.AppendChild(child);
            }
        }

        private void CreateBlockName(XmlNode node)
        {
            {
                this.BlockName = node.InnerText;
            }
        }
        #endregion

        // BlockColor
        #region BlockColor
        private string _BlockColor_Default = "";
        private string _BlockColor = "";
        private bool _BlockColor_Required = false;

        public string BlockColor
        {
            get
            {
                return _BlockColor;
            }
            set
            {
                _BlockColor = value;
                OnPropertyChanged("BlockColor");
            }
        }

        private void AddBlockColorToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // BlockColor is optional and defaults to "". An empty color is left out, and on
            // reading, the missing element leaves the field at "", so the round trip still
            // matches. LayerColor works the same way.
            if (_BlockColor_Required || _BlockColor != (_BlockColor_Default))
            {
                XmlElement child = doc.CreateElement(name, "");
                child.InnerText = _BlockColor;
                parent.AppendChild(child);
            }
        }

        private void CreateBlockColor(XmlNode node)
        {
            {
                this.BlockColor = node.InnerText;
            }
        }
        #endregion

        // LayerColor
        #region LayerColor
        private string _LayerColor_Default = "";
        private string _LayerColor = "";
        private bool _LayerColor_Required = false;

        public string LayerColor
        {
            get
            {
                return _LayerColor;
            }
            set
            {
                _LayerColor = value;
                OnPropertyChanged("LayerColor");
            }
        }

        private void AddLayerColorToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_LayerColor_Required || _LayerColor != (_LayerColor_Default))
            {
                XmlElement child = doc.CreateElement(name, "");
                child.InnerText = _LayerColor;
                parent.AppendChild(child);
            }
        }

        private void CreateLayerColor(XmlNode node)
        {
            {
                this.LayerColor = node.InnerText;
            }
        }
        #endregion

        // ExtendedData1
        #region ExtendedData1
        private string _ExtendedData1 = "";
        private bool _ExtendedData1_Required = false;

        public string ExtendedData1
        {
            get
            {
                return _ExtendedData1;
            }
            set
            {
                _ExtendedData1 = value;
                OnPropertyChanged("ExtendedData1");
            }
        }

        private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // The comparison is against a literal "" rather than a stored default, so any
            // non-empty markup is written.
            if (_ExtendedData1_Required || _ExtendedData1 != "")
            {
                XmlElement child = doc.CreateElement(name, "");
                // The string is parsed as XML fragments here. Text that is not well-formed markup
                // makes InnerXml throw an XmlException at serialization time, not when the
                // property was set.
                child.InnerXml = _ExtendedData1;
                parent.AppendChild(child);
            }
        }

        private void CreateExtendedData1(XmlNode node)
        {
            // InnerXml keeps child elements and escaping exactly as they appeared under the source
            // element.
            ExtendedData1 = node.InnerXml;
        }
        #endregion
    }
}
