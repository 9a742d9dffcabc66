using System.Linq;
using System.Xml;
using System.Xml.Schema;
using System.Collections.ObjectModel;

namespace Autodesk.Gis.ObjectModels.FeatureSource
{
    /// <summary>
    /// A class corresponding to the &lt;CalculatedProperty&gt; element.
    /// </summary>
    public class CalculatedProperty : FeatureSourceObject
    {
        /// <summary>
        /// Name and Expression are both required and are always written, even when empty.
        /// </summary>
        private string _Name_Default = "";
        private string _Name = "";
        private bool _Name_Required = true;
        private string _Expression_Default = "";
        private string _Expression = "";
        private bool _Expression_Required = true;
        private string _ExtendedData1 = "";
        /// <summary>
        /// ExtendedData1 is optional and is written only when non-empty.
        /// </summary>
        private bool _ExtendedData1_Required = false;

        /// <summary>
        /// Construct a new CalculatedProperty object.
        /// </summary>
        public CalculatedProperty()
        {}

        /// <summary>
        /// Construct a new CalculatedProperty object from an XML node.
        /// </summary>
	    /// <param name="node">The underlying <see cref="System.Xml.XmlNode"/></param>
        public CalculatedProperty(System.Xml.XmlNode node) : base(node)
        {
            // Scans the direct children only. Unrecognised elements are ignored, and a repeated
            // element replaces the earlier value.
            System.Xml.XmlNode child = node.FirstChild;
            while (child != null)
            {
                switch (child.Name)
                {
        		    case "Name":
                        CreateName(child);
        			    break;
        		    case "Expression":
                        CreateExpression(child);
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
            // The call order fixes the order of elements in the saved output.
            AddNameToDom(doc, node, "Name");
            AddExpressionToDom(doc, node, "Expression");
            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        /// <summary>
        /// Deep copy this CalculatedProperty.
        /// </summary>
        /// <returns>A new CalculatedProperty with the same data.</returns>
        public override FeatureSourceObject Clone() 
        {
            // The copy goes through XML, so it holds only what AddToDom emits.
            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            System.Xml.XmlElement root = doc.CreateElement("CalculatedProperty", "");
            doc.AppendChild(root);
            AddToDom(doc, root);
            return new CalculatedProperty(root);
        }

        /// <summary>
        /// Gets or sets the Name property which is of type string.
        /// </summary>
        public string Name 
        {
            get { return _Name; }
            set
            {
                _Name = value;
                OnPropertyChanged("Name");
            }
        }

        /// <summary>
        /// When saving, the Name will be added to the DOM.
        /// </summary>
        /// <param name="doc">The XML document.</param>
        /// <param name="parent">The node to be populated.</param>
        private void AddNameToDom(System.Xml.XmlDocument doc, System.Xml.XmlElement parent, string name) 
        {
            if (_Name_Required || _Name != _Name_Default)
            {
                System.Xml.XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _Name;
                parent.AppendChild(node);
            }
        }

        private void CreateName(System.Xml.XmlNode node)
        {
            Name = node.InnerText;
        }

        /// <summary>
        /// Gets or sets the Expression property which is of type string.
        /// </summary>
        public string Expression 
        {
            get { return _Expression; }
            set
            {
                _Expression = value;
                OnPropertyChanged("Expression");
            }
        }

        /// <summary>
        /// When saving, the Expression will be added to the DOM.
        /// </summary>
        /// <param name="doc">The XML document.</param>
        /// <param name="parent">The node to be populated.</param>
        private void AddExpressionToDom(System.Xml.XmlDocument doc, System.Xml.XmlElement parent, string name) 
        {
            // Required, so an empty expression still writes an empty Expression element.
            if (_Expression_Required || _Expression != _Expression_Default)
            {
                System.Xml.XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _Expression;
                parent.AppendChild(node);
            }
        }

        private void CreateExpression(System.Xml.XmlNode node)
        {
            // The expression is stored as plain text, and any markup inside the element is lost.
            Expression = node.InnerText;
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
            if (_ExtendedData1_Required || _ExtendedData1 != "")
            {
                System.Xml.XmlElement node = doc.CreateElement(name, "");
                // Assigned as markup, so the string must be well-formed XML.
                node.InnerXml = _ExtendedData1;
                parent.AppendChild(node);
            }
        }

        private void CreateExtendedData1(System.Xml.XmlNode node)
        {
            // InnerXml keeps nested elements, matching the InnerXml write in
            // AddExtendedData1ToDom.
            ExtendedData1 = node.InnerXml;
        }
    }

    /// <summary>
    /// A collection of CalculatedProperty objects.
    /// </summary>
	public class CalculatedPropertyCollection : ObservableCollection<CalculatedProperty>
	{}
}
