using System.Linq;
using System.Xml;
using System.Xml.Schema;
using System.Collections.ObjectModel;

namespace Autodesk.Gis.ObjectModels.FeatureSource
{
    /// <summary>
    /// A class corresponding to the &lt;SpatialContext&gt; element.
    /// </summary>
    public class SpatialContext : FeatureSourceObject
    {
        /// <summary>
        /// Name and CoordinateSystem are required, so both are always written, even as empty
        /// elements.
        /// </summary>
        private string _Name_Default = "";
        private string _Name = "";
        private bool _Name_Required = true;
        private string _CoordinateSystem_Default = "";
        private string _CoordinateSystem = "";
        private bool _CoordinateSystem_Required = true;
        private string _ExtendedData1 = "";
        /// <summary>
        /// ExtendedData1 is optional and is written only when non-empty.
        /// </summary>
        private bool _ExtendedData1_Required = false;

        /// <summary>
        /// Construct a new SpatialContext object.
        /// </summary>
        public SpatialContext()
        {}

        /// <summary>
        /// Construct a new SpatialContext object from an XML node.
        /// </summary>
	    /// <param name="node">The underlying <see cref="System.Xml.XmlNode"/></param>
        public SpatialContext(System.Xml.XmlNode node) : base(node)
        {
            // Reads direct children only. Unknown elements are ignored, and a repeated element
            // replaces the earlier value.
            System.Xml.XmlNode child = node.FirstChild;
            while (child != null)
            {
                switch (child.Name)
                {
        		    case "Name":
                        CreateName(child);
        			    break;
        		    case "CoordinateSystem":
                        CreateCoordinateSystem(child);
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
            // The call order sets the order of the child elements in the output.
            AddNameToDom(doc, node, "Name");
            AddCoordinateSystemToDom(doc, node, "CoordinateSystem");
            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        /// <summary>
        /// Deep copy this SpatialContext.
        /// </summary>
        /// <returns>A new SpatialContext with the same data.</returns>
        public override FeatureSourceObject Clone() 
        {
            // Clone copies through a fresh XML document, so the copy holds exactly what AddToDom
            // writes and the XML constructor reads.
            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            System.Xml.XmlElement root = doc.CreateElement("SpatialContext", "");
            doc.AppendChild(root);
            AddToDom(doc, root);
            return new SpatialContext(root);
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
            // Each Create call goes through the public setter, so loading raises a PropertyChanged
            // notification for every element read.
            Name = node.InnerText;
        }

        /// <summary>
        /// Gets or sets the CoordinateSystem property which is of type string.
        /// </summary>
        public string CoordinateSystem 
        {
            get { return _CoordinateSystem; }
            set
            {
                _CoordinateSystem = value;
                OnPropertyChanged("CoordinateSystem");
            }
        }

        /// <summary>
        /// When saving, the CoordinateSystem will be added to the DOM.
        /// </summary>
        /// <param name="doc">The XML document.</param>
        /// <param name="parent">The node to be populated.</param>
        private void AddCoordinateSystemToDom(System.Xml.XmlDocument doc, System.Xml.XmlElement parent, string name) 
        {
            // Always true because the field is required, so the element appears even when the
            // coordinate system is empty.
            if (_CoordinateSystem_Required || _CoordinateSystem != _CoordinateSystem_Default)
            {
                System.Xml.XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _CoordinateSystem;
                parent.AppendChild(node);
            }
        }

        private void CreateCoordinateSystem(System.Xml.XmlNode node)
        {
            // InnerText drops any markup inside the element and keeps only its text.
            CoordinateSystem = node.InnerText;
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
            // An empty string means there is no ExtendedData1 element. Reading an absent element
            // leaves the field empty, so the round trip is consistent.
            if (_ExtendedData1_Required || _ExtendedData1 != "")
            {
                System.Xml.XmlElement node = doc.CreateElement(name, "");
                // Parsed as XML, so the string must be a well-formed fragment or the assignment
                // throws.
                node.InnerXml = _ExtendedData1;
                parent.AppendChild(node);
            }
        }

        private void CreateExtendedData1(System.Xml.XmlNode node)
        {
            // InnerXml preserves nested markup, which the write side restores through InnerXml.
            ExtendedData1 = node.InnerXml;
        }
    }

    /// <summary>
    /// A collection of SpatialContext objects.
    /// </summary>
	public class SpatialContextCollection : ObservableCollection<SpatialContext>
	{}
}
