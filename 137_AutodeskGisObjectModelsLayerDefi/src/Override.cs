/*
 * Models one override entry: a symbol name, a parameter identifier, a parameter value, an optional
 * theme label and a raw XML extension block. The node constructor reads each of these by its
 * element name, and AddToDom writes them back in a fixed order. The three string fields whose
 * required flag is set are written even when empty, so the output always carries SymbolName,
 * ParameterIdentifier and ParameterValue elements. Clone builds a deep copy by serializing into a
 * scratch document and parsing it again.
 */
using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class Override : LayerDefinitionObject
    {
        private string _SymbolName_Default = "";
        private string _SymbolName = "";
        /// <summary>
        /// The required flag is set, so AddSymbolNameToDom writes the element whatever the value;
        /// the two parameter fields below follow the same rule.
        /// </summary>
        private bool _SymbolName_Required = true;

        private string _ParameterIdentifier_Default = "";
        private string _ParameterIdentifier = "";
        private bool _ParameterIdentifier_Required = true;

        private string _ParameterValue_Default = "";
        private string _ParameterValue = "";
        private bool _ParameterValue_Required = true;

        /// <summary>
        /// Optional; when it is null, no ThemeLabel element is written.
        /// </summary>
        private ThemeLabel _ThemeLabel;

        private string _ExtendedData1 = "";
        private bool _ExtendedData1_Required;

        public Override()
        {
        }

        public Override(XmlNode node)
            : base(node)
        {
            // A missing required element leaves its field at the empty initial value, and unknown
            // children are ignored.
            XmlNode child = node.FirstChild;
            while (child != null)
            {
                switch (child.Name)
                {
                    case "SymbolName":
                        this.CreateSymbolName(child);
                        break;

                    case "ParameterIdentifier":
                        this.CreateParameterIdentifier(child);
                        break;

                    case "ParameterValue":
                        this.CreateParameterValue(child);
                        break;

                    case "ThemeLabel":
                        this.CreateThemeLabel(child);
                        break;

                    case "ExtendedData1":
                        this.CreateExtendedData1(child);
                        break;

                }
                child = child.NextSibling;
            }
        }

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            // The order of these calls sets the element order in the output.
            this.AddSymbolNameToDom(doc, node, "SymbolName");

            this.AddParameterIdentifierToDom(doc, node, "ParameterIdentifier");

            this.AddParameterValueToDom(doc, node, "ParameterValue");

            this.AddThemeLabelToDom(doc, node, "ThemeLabel");

            this.AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        public override LayerDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement el = doc.CreateElement("Override", "");
            doc.AppendChild(el);
            this.AddToDom(doc, el);
            return new Override(el);
        }

        public string SymbolName
        {
            get { return this._SymbolName; }
            set
            {
                this._SymbolName = value;
                OnPropertyChanged("SymbolName");
            }
        }

        private void AddSymbolNameToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // With the required flag true, the element is written even for an empty name, giving
            // an empty SymbolName element.
            if (this._SymbolName_Required || this._SymbolName != this._SymbolName_Default)
            {
                XmlElement el = doc.CreateElement(name, "");
                el.InnerText = this._SymbolName;
                parent.AppendChild(el);
            }
        }

        private void CreateSymbolName(System.Xml.XmlNode node)
        {
            // InnerText flattens any child markup to its text.
            this.SymbolName = node.InnerText;
        }

        public string ParameterIdentifier
        {
            get { return this._ParameterIdentifier; }
            set
            {
                this._ParameterIdentifier = value;
                OnPropertyChanged("ParameterIdentifier");
            }
        }

        private void AddParameterIdentifierToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Written even when empty, because the required flag is set.
            if (this._ParameterIdentifier_Required || this._ParameterIdentifier != this._ParameterIdentifier_Default)
            {
                XmlElement el = doc.CreateElement(name, "");
                el.InnerText = this._ParameterIdentifier;
                parent.AppendChild(el);
            }
        }

        private void CreateParameterIdentifier(System.Xml.XmlNode node)
        {
            // A repeated ParameterIdentifier element replaces the earlier value.
            this.ParameterIdentifier = node.InnerText;
        }

        public string ParameterValue
        {
            get { return this._ParameterValue; }
            set
            {
                this._ParameterValue = value;
                OnPropertyChanged("ParameterValue");
            }
        }

        private void AddParameterValueToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Written even when empty, because the required flag is set.
            if (this._ParameterValue_Required || this._ParameterValue != this._ParameterValue_Default)
            {
                XmlElement el = doc.CreateElement(name, "");
                el.InnerText = this._ParameterValue;
                parent.AppendChild(el);
            }
        }

        private void CreateParameterValue(System.Xml.XmlNode node)
        {
            // InnerText flattens any child markup to its text.
            this.ParameterValue = node.InnerText;
        }

        public ThemeLabel ThemeLabel
        {
            get { return this._ThemeLabel; }
            // Swaps the ModelChanged subscription from the old label to the new one, so only the
            // current label forwards its changes to OnChildModelChanged.
            set
            {
                if (this._ThemeLabel != null)
                {
                    this._ThemeLabel.ModelChanged -= this.OnChildModelChanged;
                }
                this._ThemeLabel = value;
                OnPropertyChanged("ThemeLabel");
                if (this._ThemeLabel != null)
                {
                    this._ThemeLabel.ModelChanged += this.OnChildModelChanged;
                }
            }
        }

        private void AddThemeLabelToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (this._ThemeLabel != null)
            {
                // The wrapper element named ThemeLabel is created here, and the label writes its
                // own content inside it.
                XmlElement el = doc.CreateElement(name, "");
                parent.AppendChild(el);
                this._ThemeLabel.AddToDom(doc, el);
            }
        }

        private void CreateThemeLabel(System.Xml.XmlNode node)
        {
            // A new ThemeLabel is built from the element and set through the property, which hooks
            // its change event.
            this.ThemeLabel = new ThemeLabel(node);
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
            // Written when required or non-empty; InnerXml re-parses the string as markup and
            // throws XmlException if it is malformed.
            if (this._ExtendedData1_Required || this._ExtendedData1 != "")
            {
                XmlElement el = doc.CreateElement(name, "");
                el.InnerXml = this._ExtendedData1;
                parent.AppendChild(el);
            }
        }

        private void CreateExtendedData1(XmlNode node)
        {
            // Captures the children as markup text so nested elements are kept.
            this.ExtendedData1 = node.InnerXml;
        }
    }
}
