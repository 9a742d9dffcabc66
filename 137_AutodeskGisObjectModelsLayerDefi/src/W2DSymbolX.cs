/*
 * Extends the base symbol with a nested W2DSymbol object, three optional colour strings and a raw
 * XML extension block. The node constructor routes child elements by name to Create methods that
 * assign through the properties, so change notices and child event wiring also happen during
 * parsing. AddToDom writes the base content, then W2DSymbol, FillColor, LineColor, TextColor and
 * ExtendedData1 in that order. InitializeComplexMembers assigns an empty W2DSymbol, and a parsed
 * W2DSymbol element replaces whatever object is held. Clone gets a deep copy by writing to a
 * scratch document and reading it back.
 */
using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class W2DSymbolX : Symbol
    {
        /// <summary>
        /// Nested symbol; when it is null, no W2DSymbol element is written.
        /// </summary>
        private W2DSymbol _W2DSymbol;

        /// <summary>
        /// The colour fields are not required, so each is written only once its value differs from
        /// its default.
        /// </summary>
        private string _FillColor_Default = "";
        private string _FillColor = "";
        private bool _FillColor_Required;

        private string _LineColor_Default = "";
        private string _LineColor = "";
        private bool _LineColor_Required;

        private string _TextColor_Default = "";
        private string _TextColor = "";
        private bool _TextColor_Required;

        private string _ExtendedData1 = "";
        private bool _ExtendedData1_Required;

        public W2DSymbolX()
        {
        }

        public W2DSymbolX(XmlNode node)
            : base(node)
        {
            // Unknown children are ignored. A repeated element replaces the earlier value, and
            // each W2DSymbol element swaps in a fresh nested object.
            XmlNode child = node.FirstChild;
            while (child != null)
            {
                switch (child.Name)
                {
                    case "W2DSymbol":
                        this.CreateW2DSymbol(child);
                        break;

                    case "FillColor":
                        this.CreateFillColor(child);
                        break;

                    case "LineColor":
                        this.CreateLineColor(child);
                        break;

                    case "TextColor":
                        this.CreateTextColor(child);
                        break;

                    case "ExtendedData1":
                        this.CreateExtendedData1(child);
                        break;

                }
                child = child.NextSibling;
            }
        }

        protected override void InitializeComplexMembers()
        {
            base.InitializeComplexMembers();

            // Set through the property so the new object's ModelChanged is hooked to
            // OnChildModelChanged.
            this.W2DSymbol = new W2DSymbol();
        }

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            // Base content comes before this type's elements.
            base.AddToDom(doc, node);

            this.AddW2DSymbolToDom(doc, node, "W2DSymbol");
            this.AddFillColorToDom(doc, node, "FillColor");
            this.AddLineColorToDom(doc, node, "LineColor");
            this.AddTextColorToDom(doc, node, "TextColor");
            this.AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        public override LayerDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement el = doc.CreateElement("W2DSymbolX", "");
            doc.AppendChild(el);
            this.AddToDom(doc, el);
            return new W2DSymbolX(el);
        }

        public W2DSymbol W2DSymbol
        {
            get { return this._W2DSymbol; }
            // Detaches from the old nested symbol before storing the new one, so only the current
            // object forwards ModelChanged to OnChildModelChanged. Assigning null clears the link
            // without subscribing.
            set
            {
                if (this._W2DSymbol != null)
                {
                    this._W2DSymbol.ModelChanged -= this.OnChildModelChanged;
                }
                this._W2DSymbol = value;
                OnPropertyChanged("W2DSymbol");
                if (this._W2DSymbol != null)
                {
                    this._W2DSymbol.ModelChanged += this.OnChildModelChanged;
                }
            }
        }

        private void AddW2DSymbolToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (this._W2DSymbol != null)
            {
                // The wrapper element joins the tree first, and the nested symbol then writes its
                // fields into it.
                XmlElement el = doc.CreateElement(name, "");
                parent.AppendChild(el);
                this._W2DSymbol.AddToDom(doc, el);
            }
        }

        private void CreateW2DSymbol(System.Xml.XmlNode node)
        {
            // Built from the element and assigned through the property, which moves the change
            // event off the previous object.
            this.W2DSymbol = new W2DSymbol(node);
        }

        public string FillColor
        {
            get { return this._FillColor; }
            set
            {
                this._FillColor = value;
                OnPropertyChanged("FillColor");
            }
        }

        private void AddFillColorToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Omitted while FillColor equals its default; setting it to "A" writes a FillColor
            // element with text A.
            if (this._FillColor_Required || this._FillColor != this._FillColor_Default)
            {
                XmlElement el = doc.CreateElement(name, "");
                el.InnerText = this._FillColor;
                parent.AppendChild(el);
            }
        }

        private void CreateFillColor(System.Xml.XmlNode node)
        {
            // InnerText flattens child markup to its text content.
            this.FillColor = node.InnerText;
        }

        public string LineColor
        {
            get { return this._LineColor; }
            set
            {
                this._LineColor = value;
                OnPropertyChanged("LineColor");
            }
        }

        private void AddLineColorToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Follows the same rule as FillColor: written only when required or changed from the
            // default.
            if (this._LineColor_Required || this._LineColor != this._LineColor_Default)
            {
                XmlElement el = doc.CreateElement(name, "");
                el.InnerText = this._LineColor;
                parent.AppendChild(el);
            }
        }

        private void CreateLineColor(System.Xml.XmlNode node)
        {
            // InnerText flattens child markup to its text content.
            this.LineColor = node.InnerText;
        }

        public string TextColor
        {
            get { return this._TextColor; }
            set
            {
                this._TextColor = value;
                OnPropertyChanged("TextColor");
            }
        }

        private void AddTextColorToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Follows the same rule as FillColor: written only when required or changed from the
            // default.
            if (this._TextColor_Required || this._TextColor != this._TextColor_Default)
            {
                XmlElement el = doc.CreateElement(name, "");
                el.InnerText = this._TextColor;
                parent.AppendChild(el);
            }
        }

        private void CreateTextColor(System.Xml.XmlNode node)
        {
            // A repeated TextColor element replaces the earlier value.
            this.TextColor = node.InnerText;
        }

        public string ExtendedData1
        {
            get { return this._ExtendedData1; }
            set
            {
                this._ExtendedData1 = value;
                OnPropertyChanged("ExtendedData1");
            }
        }

        private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Written when required or non-empty; InnerXml parses the string as markup and throws
            // XmlException if it is malformed.
            if (this._ExtendedData1_Required || this._ExtendedData1 != "")
            {
                XmlElement el = doc.CreateElement(name, "");
                el.InnerXml = this._ExtendedData1;
                parent.AppendChild(el);
            }
        }

        private void CreateExtendedData1(XmlNode node)
        {
            // Reads the children as markup text so nested elements survive a later write.
            this.ExtendedData1 = node.InnerXml;
        }
    }
}
