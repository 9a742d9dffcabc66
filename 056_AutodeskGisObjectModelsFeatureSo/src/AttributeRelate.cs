using System;
using System.Linq;
using System.Xml;
using System.Xml.Schema;
using System.Collections.ObjectModel;

namespace Autodesk.Gis.ObjectModels.FeatureSource
{
    /// <summary>
    /// A class corresponding to the &lt;AttributeRelate&gt; element.
    /// </summary>
    public class AttributeRelate : FeatureSourceObject
    {
        /// <summary>
        /// Holds the parsed RelateProperty children. It must be non-null before any child element
        /// is read and before saving, because both paths use it without a null check.
        /// </summary>
        private RelatePropertyCollection _RelatePropertys;
        private string _AttributeClass_Default = "";
        private string _AttributeClass = "";
        private bool _AttributeClass_Required = true;
        private string _ResourceId_Default = "";
        private string _ResourceId = "";
        private bool _ResourceId_Required = true;
        private string _Name_Default = "";
        private string _Name = "";
        private bool _Name_Required = true;
        private string _AttributeNameDelimiter_Default = "";
        private string _AttributeNameDelimiter = "";
        private bool _AttributeNameDelimiter_Required = false;
        /// <summary>
        /// The default is LeftOuter, so a LeftOuter relate writes no RelateType element, and
        /// reading it back leaves the field at LeftOuter.
        /// </summary>
        private RelateTypeEnum _RelateType_Default = RelateTypeEnum.LeftOuter;
        private RelateTypeEnum _RelateType = RelateTypeEnum.LeftOuter;
        private bool _RelateType_Required = false;
        /// <summary>
        /// ForceOneToOne defaults to true, so only a false value is written out.
        /// </summary>
        private bool _ForceOneToOne_Default = true;
        private bool _ForceOneToOne = true;
        private bool _ForceOneToOne_Required = false;
        /// <summary>
        /// ExtendedData1 has no _Default field. Its write test compares against the empty string
        /// directly.
        /// </summary>
        private string _ExtendedData1 = "";
        private bool _ExtendedData1_Required = false;

        /// <summary>
        /// Construct a new AttributeRelate object.
        /// </summary>
        public AttributeRelate()
        {}

        /// <summary>
        /// Construct a new AttributeRelate object from an XML node.
        /// </summary>
	    /// <param name="node">The underlying <see cref="System.Xml.XmlNode"/></param>
        public AttributeRelate(System.Xml.XmlNode node) : base(node)
        {
            // Walks the direct children only. Elements with unknown names are skipped. A repeated
            // scalar element overwrites the earlier value, but every RelateProperty element adds a
            // new entry.
            System.Xml.XmlNode child = node.FirstChild;
            while (child != null)
            {
                switch (child.Name)
                {
        		    case "RelateProperty":
                        // Adds to _RelatePropertys, so the collection must already exist by the
                        // time the first child is visited.
                        CreateRelateProperty(child);
        			    break;
        		    case "AttributeClass":
                        CreateAttributeClass(child);
        			    break;
        		    case "ResourceId":
                        CreateResourceId(child);
        			    break;
        		    case "Name":
                        CreateName(child);
        			    break;
        		    case "AttributeNameDelimiter":
                        CreateAttributeNameDelimiter(child);
        			    break;
        		    case "RelateType":
                        CreateRelateType(child);
        			    break;
        		    case "ForceOneToOne":
                        CreateForceOneToOne(child);
        			    break;
        		    case "ExtendedData1":
                        CreateExtendedData1(child);
        			    break;
                }
                child = child.NextSibling;
            }
        }

        /// <summary>
        /// Gives every instance an empty RelateProperty collection, so reading and saving never see
        /// a null collection.
        /// </summary>
        protected override void InitializeComplexMembers()
        {
            base.InitializeComplexMembers();
            // create an initial empty child RelateProperty object
            RelatePropertys = new RelatePropertyCollection(); 
        }

        /// <summary>
        /// Adds the data of this object to the DOM.
        /// </summary>
        /// <param name="doc">The XML document.</param>
        /// <param name="node">The node to be populated.</param>
        public override void AddToDom(System.Xml.XmlDocument doc, System.Xml.XmlElement node) 
        {
            // The call order fixes the order of child elements in the output. RelateProperty
            // elements come first, then the scalars in a fixed sequence.
            AddRelatePropertysToDom(doc, node, "RelateProperty");
            AddAttributeClassToDom(doc, node, "AttributeClass");
            AddResourceIdToDom(doc, node, "ResourceId");
            AddNameToDom(doc, node, "Name");
            AddAttributeNameDelimiterToDom(doc, node, "AttributeNameDelimiter");
            AddRelateTypeToDom(doc, node, "RelateType");
            AddForceOneToOneToDom(doc, node, "ForceOneToOne");
            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        /// <summary>
        /// Deep copy this AttributeRelate.
        /// </summary>
        /// <returns>A new AttributeRelate with the same data.</returns>
        public override FeatureSourceObject Clone() 
        {
            // Clone round-trips through a throwaway XML document. It copies only what AddToDom
            // writes and the XML constructor reads back, so any member left out of either path is
            // lost in the copy.
            System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
            System.Xml.XmlElement root = doc.CreateElement("AttributeRelate", "");
            doc.AppendChild(root);
            AddToDom(doc, root);
            return new AttributeRelate(root);
        }

        /// <summary>
        /// Gets or sets the RelatePropertys property which is of type RelatePropertyCollection.
        /// </summary>
        public RelatePropertyCollection RelatePropertys 
        {
            get { return _RelatePropertys; }
            // Unhooks the old collection before replacing it, so edits to a discarded collection
            // no longer raise change notifications on this object.
            set
            {
                if (_RelatePropertys != null)
                {
                    _RelatePropertys.CollectionChanged -= new System.Collections.Specialized.NotifyCollectionChangedEventHandler(OnCollectionChanged);
                }
                _RelatePropertys = value;
                // The change is reported under the name "RelateProperty", not the property's own
                // name, so bindings that listen for it must use that string.
                OnPropertyChanged("RelateProperty");
                if (_RelatePropertys != null)
                {
                    _RelatePropertys.CollectionChanged += new System.Collections.Specialized.NotifyCollectionChangedEventHandler(OnCollectionChanged);
                }
            }
        }

        /// <summary>
        /// The RelatePropertys will be added to the DOM.
        /// </summary>
        /// <param name="doc">The XML document.</param>
        /// <param name="parent">The node to be populated.</param>
        /// <param name="name">The tag name for the given RelatePropertys.</param>
        private void AddRelatePropertysToDom(System.Xml.XmlDocument doc, System.Xml.XmlElement parent, string name)
        {
            // Each item gets its own element named by the name argument, so N items produce N
            // sibling elements. An empty collection writes nothing.
            foreach (RelateProperty node in _RelatePropertys)
            {
                System.Xml.XmlElement child = doc.CreateElement(name, "");
                parent.AppendChild(child);
                node.AddToDom(doc, child);
            }
        }

        private void CreateRelateProperty(System.Xml.XmlNode node)
        {
            _RelatePropertys.Add(new RelateProperty(node));
        }

        /// <summary>
        /// Gets or sets the AttributeClass property which is of type string.
        /// </summary>
        public string AttributeClass 
        {
            get { return _AttributeClass; }
            set
            {
                _AttributeClass = value;
                OnPropertyChanged("AttributeClass");
            }
        }

        /// <summary>
        /// When saving, the AttributeClass will be added to the DOM.
        /// </summary>
        /// <param name="doc">The XML document.</param>
        /// <param name="parent">The node to be populated.</param>
        private void AddAttributeClassToDom(System.Xml.XmlDocument doc, System.Xml.XmlElement parent, string name) 
        {
            // Required fields are always written, even when empty. A non-required field is written
            // only when it differs from its default, so a reader that finds the element missing
            // falls back to the same default.
            if (_AttributeClass_Required || _AttributeClass != _AttributeClass_Default)
            {
                System.Xml.XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _AttributeClass;
                parent.AppendChild(node);
            }
        }

        private void CreateAttributeClass(System.Xml.XmlNode node)
        {
            // InnerText joins all text under the element and drops any markup.
            AttributeClass = node.InnerText;
        }

        /// <summary>
        /// Gets or sets the ResourceId property which is of type string.
        /// </summary>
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
        /// When saving, the ResourceId will be added to the DOM.
        /// </summary>
        /// <param name="doc">The XML document.</param>
        /// <param name="parent">The node to be populated.</param>
        private void AddResourceIdToDom(System.Xml.XmlDocument doc, System.Xml.XmlElement parent, string name) 
        {
            if (_ResourceId_Required || _ResourceId != _ResourceId_Default)
            {
                System.Xml.XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _ResourceId;
                parent.AppendChild(node);
            }
        }

        private void CreateResourceId(System.Xml.XmlNode node)
        {
            ResourceId = node.InnerText;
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
        /// Gets or sets the AttributeNameDelimiter property which is of type string.
        /// </summary>
        public string AttributeNameDelimiter 
        {
            get { return _AttributeNameDelimiter; }
            set
            {
                _AttributeNameDelimiter = value;
                OnPropertyChanged("AttributeNameDelimiter");
            }
        }

        /// <summary>
        /// When saving, the AttributeNameDelimiter will be added to the DOM.
        /// </summary>
        /// <param name="doc">The XML document.</param>
        /// <param name="parent">The node to be populated.</param>
        private void AddAttributeNameDelimiterToDom(System.Xml.XmlDocument doc, System.Xml.XmlElement parent, string name) 
        {
            // The delimiter is optional, so an empty delimiter is omitted from the output.
            if (_AttributeNameDelimiter_Required || _AttributeNameDelimiter != _AttributeNameDelimiter_Default)
            {
                System.Xml.XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _AttributeNameDelimiter;
                parent.AppendChild(node);
            }
        }

        private void CreateAttributeNameDelimiter(System.Xml.XmlNode node)
        {
            AttributeNameDelimiter = node.InnerText;
        }

        /// <summary>
        /// Gets or sets the RelateType property which is of type RelateTypeEnum.
        /// </summary>
        public RelateTypeEnum RelateType 
        {
            get { return _RelateType; }
            set
            {
                _RelateType = value;
                OnPropertyChanged("RelateType");
            }
        }

        /// <summary>
        /// When saving, the RelateType will be added to the DOM.
        /// </summary>
        /// <param name="doc">The XML document.</param>
        /// <param name="parent">The node to be populated.</param>
        private void AddRelateTypeToDom(System.Xml.XmlDocument doc, System.Xml.XmlElement parent, string name) 
        {
            if (_RelateType_Required || _RelateType != _RelateType_Default)
            {
                System.Xml.XmlElement node = doc.CreateElement(name, "");
                // Writes the enum member name, for example "Inner", not its number.
                node.InnerText = _RelateType.ToString();
                parent.AppendChild(node);
            }
        }

        private void CreateRelateType(System.Xml.XmlNode node)
        {
            // Enum.Parse is case-sensitive here and throws on a name that is not a RelateTypeEnum
            // member. A numeric string such as "2" is also accepted and maps to Inner.
            RelateType = (RelateTypeEnum) Enum.Parse(_RelateType.GetType(), node.InnerText);
        }

        /// <summary>
        /// Gets or sets the ForceOneToOne property which is of type bool.
        /// </summary>
        public bool ForceOneToOne 
        {
            get { return _ForceOneToOne; }
            set
            {
                _ForceOneToOne = value;
                OnPropertyChanged("ForceOneToOne");
            }
        }

        /// <summary>
        /// When saving, the ForceOneToOne will be added to the DOM.
        /// </summary>
        /// <param name="doc">The XML document.</param>
        /// <param name="parent">The node to be populated.</param>
        private void AddForceOneToOneToDom(System.Xml.XmlDocument doc, System.Xml.XmlElement parent, string name) 
        {
            if (_ForceOneToOne_Required || _ForceOneToOne != _ForceOneToOne_Default)
            {
                System.Xml.XmlElement node = doc.CreateElement(name, "");
                // Lower-cased so the output reads "true" or "false", not the "True" or "False"
                // that bool.ToString returns.
                node.InnerText = _ForceOneToOne.ToString().ToLower();
                parent.AppendChild(node);
            }
        }

        private void CreateForceOneToOne(System.Xml.XmlNode node)
        {
            // bool.Parse ignores case but throws on anything other than true or false, for example
            // "1".
            ForceOneToOne = bool.Parse(node.InnerText);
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
            // Written only when non-empty, because no element means the value is empty.
            if (_ExtendedData1_Required || _ExtendedData1 != "")
            {
                System.Xml.XmlElement node = doc.CreateElement(name, "");
                // Assigned as InnerXml, so the string is parsed as markup. Its child elements
                // survive a round trip, but text that is not well-formed XML throws here.
                node.InnerXml = _ExtendedData1;
                parent.AppendChild(node);
            }
        }

        private void CreateExtendedData1(System.Xml.XmlNode node)
        {
            // InnerXml keeps nested elements intact rather than flattening them to text.
            ExtendedData1 = node.InnerXml;
        }
    }

    /// <summary>
    /// A collection of AttributeRelate objects.
    /// </summary>
	public class AttributeRelateCollection : ObservableCollection<AttributeRelate>
	{}
}
