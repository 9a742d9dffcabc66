/*
 * Maps a symbol reference between XML and an observable object, using two text fields: ResourceId
 * and LibraryItemName. The XmlNode constructor reads them from matching child elements, and
 * AddToDom always writes both, because each is marked required. Setters raise property-change
 * notifications, and Clone makes a copy by serializing to a new document and reading it back.
 */
using System.Xml;
using System.Windows;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class W2DSymbol : LayerDefinitionObject
    {
        #region Constructors
        
        public W2DSymbol()
        {
        }

        public W2DSymbol(XmlNode node)
            : base(node)
        {
            // Other child names are skipped; a repeated element keeps the last value.
            for (XmlNode ChildCurrent = node.FirstChild; ChildCurrent != null; ChildCurrent = ChildCurrent.NextSibling)
            {
                switch (ChildCurrent.Name)
                {
                    case "ResourceId":
                        CreateResourceId(ChildCurrent);
                        break;
                    case "LibraryItemName":
                        CreateLibraryItemName(ChildCurrent);
                        break;
                }
            }
        }
        #endregion

        #region ModelEntity Interface

        /// <summary>
        /// base.AddToDom is not called, so the output is only these two elements, in this order.
        /// </summary>
        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            AddResourceIdToDom(doc, node, "ResourceId");
            AddLibraryItemNameToDom(doc, node, "LibraryItemName");
        }

        public override LayerDefinitionObject Clone()
        {
            // The root is named W2DSymbol, and the copy is rebuilt by the XmlNode constructor.
            XmlDocument d = new XmlDocument();
            XmlElement node = d.CreateElement("W2DSymbol", "");
            d.AppendChild(node);

            this.AddToDom(d, node);

            return new W2DSymbol(node);
        }
        #endregion

        #region Properties

        private string _ResourceId_Default = "";
        private string _ResourceId = "";
        public string ResourceId
        {
            get { return _ResourceId; }
            set
            {
                _ResourceId = value;
                OnPropertyChanged("ResourceId");
            }
        }
        /// <summary>
        /// Required, so ResourceId is written even when empty, as an empty element.
        /// </summary>
        private bool _ResourceId_Required = true;
        private void AddResourceIdToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // InnerText escapes the value, so a ResourceId containing & or < comes back unchanged
            // after a round trip.
            if (_ResourceId_Required || (_ResourceId != _ResourceId_Default))
            {
                XmlElement e = doc.CreateElement(name, "");
                e.InnerText = _ResourceId;
                parent.AppendChild(e);
            }
        }
        private void CreateResourceId(XmlNode node)
        {
            this.ResourceId = node.InnerText;
        }

        private string _LibraryItemName_Default = "";
        private string _LibraryItemName = "";
        public string LibraryItemName
        {
            get { return _LibraryItemName; }
            set
            {
                _LibraryItemName = value;
                OnPropertyChanged("LibraryItemName");
            }
        }
        private bool _LibraryItemName_Required = true;
        private void AddLibraryItemNameToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Also required: LibraryItemName is always emitted, even when it still equals the
            // empty default.
            if (_LibraryItemName_Required || (_LibraryItemName != _LibraryItemName_Default))
            {
                XmlElement e = doc.CreateElement(name, "");
                e.InnerText = _LibraryItemName;
                parent.AppendChild(e);
            }
        }
        private void CreateLibraryItemName(XmlNode node)
        {
            this.LibraryItemName = node.InnerText;
        }
        #endregion
    }
}
