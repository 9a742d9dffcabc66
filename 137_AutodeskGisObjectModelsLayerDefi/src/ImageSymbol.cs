/*
 * Extends the base symbol with an optional image child, a Content string and a raw XML extension
 * block, each mapped to a same-named child element. Parsing walks the node's children and routes
 * each by name to a Create method that sets the property. AddToDom writes the base fields first,
 * then Image, Content and ExtendedData1 in that order. Clone round-trips through a scratch
 * XmlDocument to get a deep copy.
 */
using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class ImageSymbol : Symbol
    {
        /// <summary>
        /// Optional child object; when it is null, no Image element is written.
        /// </summary>
        private ImageSource _Image;

        private string _Content_Default = "";
        private string _Content = "";
        private bool _Content_Required;

        private string _ExtendedData1 = "";
        private bool _ExtendedData1_Required;

        public ImageSymbol()
        {
        }

        public ImageSymbol(XmlNode node)
            : base(node)
        {
            // Unknown names are skipped, and a repeated scalar element overwrites the earlier
            // value.
            XmlNode child = node.FirstChild;
            while (child != null)
            {
                switch (child.Name)
                {
                    case "Image":
                        this.CreateImage(child);
                        break;

                    case "Content":
                        this.CreateContent(child);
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
            // Base elements are written before this type's own, which fixes the element order in
            // the output.
            base.AddToDom(doc, node);

            this.AddImageToDom(doc, node, "Image");
            this.AddContentToDom(doc, node, "Content");
            this.AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        public override LayerDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement el = doc.CreateElement("ImageSymbol", "");
            doc.AppendChild(el);
            this.AddToDom(doc, el);
            return new ImageSymbol(el);
        }

        public ImageSource Image
        {
            get { return this._Image; }
            // Moves the ModelChanged subscription from the old image to the new one, so edits
            // inside the current image reach OnChildModelChanged and a replaced image no longer
            // does. Setting the same instance again detaches and then reattaches it, leaving one
            // subscription.
            set
            {
                if (this._Image != null)
                {
                    this._Image.ModelChanged -= this.OnChildModelChanged;
                }
                this._Image = value;
                OnPropertyChanged("Image");
                if (this._Image != null)
                {
                    this._Image.ModelChanged += this.OnChildModelChanged;
                }
            }
        }

        private void AddImageToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (this._Image != null)
            {
                // The wrapper element is attached to the parent before the image fills it, so the
                // image writes into an element already in the tree.
                XmlElement el = doc.CreateElement(name, "");
                parent.AppendChild(el);
                this._Image.AddToDom(doc, el);
            }
        }

        private void CreateImage(System.Xml.XmlNode node)
        {
            this.Image = new ImageSource(node);
        }

        public string Content
        {
            get { return this._Content; }
            set
            {
                this._Content = value;
                OnPropertyChanged("Content");
            }
        }

        private void AddContentToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Skipped while Content equals its default, unless the required flag is set.
            if (this._Content_Required || this._Content != this._Content_Default)
            {
                XmlElement el = doc.CreateElement(name, "");
                el.InnerText = this._Content;
                parent.AppendChild(el);
            }
        }

        private void CreateContent(System.Xml.XmlNode node)
        {
            this.Content = node.InnerText;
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
            // Written only when required or non-empty.
            if (this._ExtendedData1_Required || this._ExtendedData1 != "")
            {
                XmlElement el = doc.CreateElement(name, "");
                // InnerXml parses the stored string as markup, so child elements survive the round
                // trip; malformed text throws XmlException.
                el.InnerXml = this._ExtendedData1;
                parent.AppendChild(el);
            }
        }

        private void CreateExtendedData1(XmlNode node)
        {
            // InnerXml keeps the node's children as markup text rather than flattening them to
            // plain text.
            this.ExtendedData1 = node.InnerXml;
        }
    }
}
