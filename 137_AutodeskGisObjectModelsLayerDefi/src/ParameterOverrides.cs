using Autodesk.Gis.ObjectModels.LayerDefinition;
using System.Xml;
using System.Collections.Specialized;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class ParameterOverrides : LayerDefinitionObject
    {

        public ParameterOverrides()
        {

        }

        /// <summary>
        /// Each Override element appends a new item, so duplicates are kept in document order.
        /// </summary>
        public ParameterOverrides(XmlNode node) : base(node)
        {
            // load child nodes
            for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch (child.Name)
                {
                    case "Override":
                        CreateOverride(child);
                        break;
                    case "ExtendedData1":
                        CreateExtendedData1(child);
                        break;
                }
            }
        }

        /// <summary>
        /// The collection has to exist before the loader adds to it.
        /// </summary>
        protected override void InitializeComplexMembers()
        {
            base.InitializeComplexMembers();
            Overrides = new OverrideCollection();
        }

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            AddOverridesToDom(doc, node, "Override");
            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        /// <summary>
        /// Makes a copy of this object.
        /// </summary>
        /// <returns>The copied object.</returns>
        public override LayerDefinitionObject Clone()
        {
            XmlDocument tempDoc = new XmlDocument();
            XmlElement tempNode = tempDoc.CreateElement("ParameterOverrides", "");
            tempDoc.AppendChild(tempNode);
            this.AddToDom(tempDoc, tempNode);
            return new ParameterOverrides(tempNode);
        }

        #region Override - Required (property)

        // the actual value
        private OverrideCollection _Overrides;

        /// <summary>
        /// Gets or sets an instance of an Override.
        /// </summary>
        public OverrideCollection Overrides
        {
            get { return _Overrides; }
            set
            {

                if (_Overrides != null)
                {
                    _Overrides.CollectionChanged -= new NotifyCollectionChangedEventHandler(OnCollectionChanged);
                }

                _Overrides = value;
                // The notification uses the element name "Override", not the property name
                // "Overrides"; listeners must match that string.
                OnPropertyChanged("Override");

                if (_Overrides != null)
                {
                    _Overrides.CollectionChanged += new NotifyCollectionChangedEventHandler(OnCollectionChanged);
                }
            }
        }


        // outputs the XML for this collection
        private void AddOverridesToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Writes one Override element per item and nothing when the collection is empty; a
            // null collection throws here.
            foreach (Override childOverride in _Overrides)
            {
                XmlElement node = doc.CreateElement(name, "");
                parent.AppendChild(node);
                childOverride.AddToDom(doc, node);
            }
        }

        // creates a new instance from the specified node
        private void CreateOverride(XmlNode node)
        {
            // Adding raises CollectionChanged through the handler the setter attached.
            _Overrides.Add(new Override(node));
        }

        #endregion

        #region ExtendedData1 - Required (property)

        // indicates whether this optional member is required
        private bool _ExtendedData1_Required = false;
        // the actual value
        private string _ExtendedData1 = "";

        /// <summary>
        /// Gets or sets an instance of an ExtendedData1.
        /// </summary>
        public string ExtendedData1
        {
            get { return _ExtendedData1; }
            set
            {
                _ExtendedData1 = value;
                OnPropertyChanged("ExtendedData1");
            }
        }

        // outputs the XML for this member
        private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // add element only if there is a non-default or required value
            if (_ExtendedData1_Required || _ExtendedData1 != "")
            {
                XmlElement node = doc.CreateElement(name, "");
                node.InnerXml = _ExtendedData1;
                parent.AppendChild(node);
            }
        }

        // creates a new instance from the specified node
        private void CreateExtendedData1(XmlNode node)
        {
            this.ExtendedData1 = node.InnerXml;
        }

        #endregion

    }
}
