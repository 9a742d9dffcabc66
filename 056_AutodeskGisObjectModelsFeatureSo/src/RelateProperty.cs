using System.Linq;
using System.Xml;
using System.Xml.Schema;
using System.Collections.ObjectModel;

namespace Autodesk.Gis.ObjectModels.FeatureSource
{
    /// <summary>
    /// A class corresponding to the &lt;RelateProperty&gt; element.
    /// </summary>
    public class RelateProperty : FeatureSourceObject
    {
        /// <summary>
        /// Pairs a feature-class property with an attribute-class property. Both sides are
        /// required, so both elements are always written.
        /// </summary>
        private string _FeatureClassProperty_Default = "";
        private string _FeatureClassProperty = "";
        private bool _FeatureClassProperty_Required = true;
        private string _AttributeClassProperty_Default = "";
        private string _AttributeClassProperty = "";
        private bool _AttributeClassProperty_Required = true;
        private string _ExtendedData1 = "";
        /// <summary>
        /// ExtendedData1 is optional and is omitted when empty.
        /// </summary>
        private bool _ExtendedData1_Required = false;

        /// <summary>
        /// Construct a new RelateProperty object.
        /// </summary>
        public RelateProperty()
        {}

        /// <summary>
        /// Construct a new RelateProperty object from an XML node.
        /// </summary>
	    /// <param name="node">The underlying <see cref="System.Xml.XmlNode"/></param>
        public RelateProperty(System.Xml.XmlNode node) : base(node)
        {
            // Only direct children are read. Unknown names are skipped, and later duplicates
            // overwrite earlier values.
            System.Xml.XmlNode child = node.FirstChild;
            while (child != null)
            {
                switch (child.Name)
                {
        		    case "FeatureClassProperty":
                        CreateFeatureClassProperty(child);
        			    break;
        		    case "AttributeClassProperty":
                        CreateAttributeClassProperty(child);
        			    break;
        		    case "ExtendedData1":
                        CreateExtendedData1(child);
        			    break;
                }
                child = child.NextSibling;
            }
        }

        /// <summary>
        /// Adds the data of this object to the DOM.
        /// </summary>
        /// <param name="doc">The XML document.</param>
        /// <param name="node">The node to be populated.</param>
        public override void AddToDom(System.Xml.XmlDocument doc, System.Xml.XmlElement node) 
        {
            // The feature-class side is written before the attribute-class side. The reader
            // accepts either order.
            AddFeatureClassPropertyToDom(doc, node, "FeatureClassProperty");
            AddAttributeClassPropertyToDom(doc, node, "AttributeClassProperty");
            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        /// <summary>
        /// Deep copy this RelateProperty.
        /// </summary>
        /// <returns>A new RelateProperty with the same data.</returns>
        public override FeatureSourceObject Clone() 
        {
            // Deep copy by serializing into a throwaway document and parsing it back.
            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            System.Xml.XmlElement root = doc.CreateElement("RelateProperty", "");
            doc.AppendChild(root);
            AddToDom(doc, root);
            return new RelateProperty(root);
        }

        /// <summary>
        /// Gets or sets the FeatureClassProperty property which is of type string.
        /// </summary>
        public string FeatureClassProperty 
        {
            get { return _FeatureClassProperty; }
            set
            {
                _FeatureClassProperty = value;
                OnPropertyChanged("FeatureClassProperty");
            }
        }

        /// <summary>
        /// When saving, the FeatureClassProperty will be added to the DOM.
        /// </summary>
        /// <param name="doc">The XML document.</param>
        /// <param name="parent">The node to be populated.</param>
        private void AddFeatureClassPropertyToDom(System.Xml.XmlDocument doc, System.Xml.XmlElement parent, string name) 
        {
            // Required, so an empty property name still produces an empty element.
            if (_FeatureClassProperty_Required || _FeatureClassProperty != _FeatureClassProperty_Default)
            {
                System.Xml.XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _FeatureClassProperty;
                parent.AppendChild(node);
            }
        }

        private void CreateFeatureClassProperty(System.Xml.XmlNode node)
        {
            FeatureClassProperty = node.InnerText;
        }

        /// <summary>
        /// Gets or sets the AttributeClassProperty property which is of type string.
        /// </summary>
        public string AttributeClassProperty 
        {
            get { return _AttributeClassProperty; }
            set
            {
                _AttributeClassProperty = value;
                OnPropertyChanged("AttributeClassProperty");
            }
        }

        /// <summary>
        /// When saving, the AttributeClassProperty will be added to the DOM.
        /// </summary>
        /// <param name="doc">The XML document.</param>
        /// <param name="parent">The node to be populated.</param>
        private void AddAttributeClassPropertyToDom(System.Xml.XmlDocument doc, System.Xml.XmlElement parent, string name) 
        {
            // Required, so it is written unconditionally, just like the feature-class side.
            if (_AttributeClassProperty_Required || _AttributeClassProperty != _AttributeClassProperty_Default)
            {
                System.Xml.XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _AttributeClassProperty;
                parent.AppendChild(node);
            }
        }

        private void CreateAttributeClassProperty(System.Xml.XmlNode node)
        {
            AttributeClassProperty = node.InnerText;
        }

        /// <summary>
        /// Gets or sets the ExtendedData1 property which is of type string.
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

        /// <summary>
        /// When saving, the ExtendedData1 will be added to the DOM.
        /// </summary>
        /// <param name="doc">The XML document.</param>
        /// <param name="parent">The node to be populated.</param>
        private void AddExtendedData1ToDom(System.Xml.XmlDocument doc, System.Xml.XmlElement parent, string name) 
        {
            // Skipped when empty, because a missing element reads back as the empty default.
            if (_ExtendedData1_Required || _ExtendedData1 != "")
            {
                System.Xml.XmlElement node = doc.CreateElement(name, "");
                // The value is set as markup. A string that is not well-formed XML throws.
                node.InnerXml = _ExtendedData1;
                parent.AppendChild(node);
            }
        }

        private void CreateExtendedData1(System.Xml.XmlNode node)
        {
            // Kept as raw inner markup so nested elements survive a save.
            ExtendedData1 = node.InnerXml;
        }
    }

    /// <summary>
    /// A collection of RelateProperty objects.
    /// </summary>
	public class RelatePropertyCollection : ObservableCollection<RelateProperty>
	{}
}
