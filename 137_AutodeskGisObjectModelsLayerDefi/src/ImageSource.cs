/*
 * Names an image by a resource identifier and an optional library item name, read from and written
 * back to XML. The constructor scans the direct children for the two element names and ignores
 * everything else. ResourceId is marked required, so AddToDom writes it even when empty, while
 * LibraryItemName appears only when it differs from its empty default. Clone serializes into a new
 * document and parses the result.
 */
using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class ImageSource : LayerDefinitionObject
    {
        public ImageSource() { }

        public ImageSource(XmlNode node) : base(node) 
        {
            for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch(child.Name)
                {
                    case "ResourceId":
                        CreateResourceId(child);
                        break;
                    case "LibraryItemName":
                        CreateLibraryItemName(child);
                        break;
                }
            }
        }

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            AddResourceIdToDom(doc, node, "ResourceId");
            AddLibraryItemNameToDom(doc, node, "LibraryItemName");
        }

        public override LayerDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement node = doc.CreateElement("ImageSource", "");
            doc.AppendChild(node);
            this.AddToDom(doc, node);
            return new ImageSource(node);
        }

        private string _ResourceId_Default = "";

        private string _ResourceId = "";
        public string ResourceId
        {
            get { return _ResourceId; }
            set { _ResourceId = value; OnPropertyChanged("ResourceId"); }
        }

        /// <summary>
        /// Because _ResourceId_Required is true, this always appends a ResourceId element; an unset
        /// id is written as an empty element rather than dropped.
        /// </summary>
        private void AddResourceIdToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_ResourceId_Required ||
                _ResourceId != _ResourceId_Default)
            {
                XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _ResourceId;
                parent.AppendChild(node);
            }
        }

        /// <summary>
        /// Takes InnerText, so any markup inside the element is flattened to its text. If several
        /// ResourceId children appear, the last one wins.
        /// </summary>
        private void CreateResourceId(XmlNode node)
        {
            this.ResourceId = node.InnerText;
        }
        private bool _ResourceId_Required = true;
        private string _LibraryItemName_Default = "";

        private string _LibraryItemName = "";
        public string LibraryItemName
        {
            get { return _LibraryItemName; }
            set { _LibraryItemName = value; OnPropertyChanged("LibraryItemName"); }
        }

        /// <summary>
        /// Optional: a blank name produces no element, and reading a file without one leaves the
        /// property at its blank default.
        /// </summary>
        private void AddLibraryItemNameToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_LibraryItemName_Required ||
                _LibraryItemName != _LibraryItemName_Default)
            {
                XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _LibraryItemName;
                parent.AppendChild(node);
            }
        }

        private void CreateLibraryItemName(XmlNode node)
        {
            this.LibraryItemName = node.InnerText;
        }
        private bool _LibraryItemName_Required = false;
    }
}
