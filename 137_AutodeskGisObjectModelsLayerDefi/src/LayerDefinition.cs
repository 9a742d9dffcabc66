using System;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using System.Xml;
using System.IO;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    /// <summary>
    /// Represents the root element of the document.
    /// <para> </para>
    /// The LayerDefinition element is the only top-level element in a
    /// LayerDefinition document.It describes the base layer definition used, and wraps
    /// the corresponding type style tee.
    /// </summary>
    public class LayerDefinition : LayerDefinitionObject
    {

        public LayerDefinition()
        {

        }

        /// <summary>
        /// When more than one layer-type element is present, the last one becomes the
        /// BaseLayerDefinition.
        /// </summary>
        public LayerDefinition(XmlNode node) : base(node)
        {
            // load child nodes
            for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch (child.Name)
                {
                    case "VectorLayerDefinition":
                        CreateVectorLayerDefinition(child);
                        break;
                    case "DrawingLayerDefinition":
                        CreateDrawingLayerDefinition(child);
                        break;
                    case "GridLayerDefinition":
                        CreateGridLayerDefinition(child);
                        break;
                }
            }
        }

        public LayerDefinition(string xml) : this(RootNodeFromXml(xml)) { }

        // get the root 'LayerDefinition' node from an XML string
        private static XmlNode RootNodeFromXml(string xml)
        {
            XmlDocument doc = new XmlDocument();
            // With no resolver, external DTDs and entities are not fetched during load.
            doc.XmlResolver = null;
            doc.LoadXml(xml);
            // Sibling nodes are walked to skip the XML declaration, comments and other nodes that
            // come before the root.
            XmlNode rootNode = doc.FirstChild;
            while ((rootNode != null) && (rootNode.Name != "LayerDefinition"))
            {
                rootNode = rootNode.NextSibling;
            }
            if (rootNode == null)
            {
                throw (new Exception("Could not find LayerDefinition element in XML string."));
            }
            return rootNode;
        }

        /// <summary>
        /// Returns an XML-serialized string of the object.
        /// Optionally indents the XML.
        /// Also adds helpful namespace references for those tools that can
        /// do XSD validations (such as the built-in .NET tools).
        /// </summary>
        /// <param name="indent">Indents the XML string if true.</param>
        /// <returns></returns>
        public string Serialize(bool indent)
        {
            XmlDocument doc = new XmlDocument();

            XmlProcessingInstruction xmlver = doc.CreateProcessingInstruction("xml", "version=\"1.0\" encoding=\"UTF-8\"");
            doc.AppendChild(xmlver);

            XmlElement tempNode = doc.CreateElement("LayerDefinition", "");
            doc.AppendChild(tempNode);
            // Members are written before the root attributes are set; the output only has these
            // attributes on the root element.
            this.AddToDom(doc, tempNode);

            tempNode.SetAttribute("xmlns:xsi", "http://www.w3.org/2001/XMLSchema-instance");
            tempNode.SetAttribute("xmlns:xsd", "http://www.w3.org/2001/XMLSchema");
            // The namespace-qualified attribute is created through the XMLSchema-instance URI so
            // that it binds to the xsi prefix declared just above.
            XmlAttribute locnode = doc.CreateAttribute("xsi:noNamespaceSchemaLocation", "http://www.w3.org/2001/XMLSchema-instance");
            locnode.Value = "LayerDefinition-2.3.0.xsd";
            tempNode.SetAttributeNode(locnode);
            // The version is fixed to match the schema file named above, whatever version was
            // read.
            tempNode.SetAttribute("version", "2.3.0");

            // StringWriter reports UTF-16, but the prolog written above still says UTF-8, so the
            // string's declared encoding matters only once it is saved as bytes.
            StringWriter sw = new StringWriter();
            XmlTextWriter xw = new XmlTextWriter(sw);
            xw.Formatting = indent ? Formatting.Indented : Formatting.None;
            doc.WriteTo(xw);

            return sw.ToString();
        }

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            AddBaseLayerDefinitionToDom(doc, node);
        }

        /// <summary>
        /// Makes a copy of this object.
        /// </summary>
        /// <returns>The copied object.</returns>
        public override LayerDefinitionObject Clone()
        {
            XmlDocument tempDoc = new XmlDocument();
            XmlElement tempNode = tempDoc.CreateElement("LayerDefinition", "");
            tempDoc.AppendChild(tempNode);
            this.AddToDom(tempDoc, tempNode);
            return new LayerDefinition(tempNode);
        }

        #region BaseLayerDefinition - Required (abstract-choice)

        // the actual value
        private BaseLayerDefinition _BaseLayerDefinition;

        /// <summary>
        /// Gets or sets an instance of an abstract-choice BaseLayerDefinition.
        /// </summary>
        public BaseLayerDefinition BaseLayerDefinition
        {
            get { return _BaseLayerDefinition; }
            set
            {

                if (_BaseLayerDefinition != null)
                {
                    _BaseLayerDefinition.ModelChanged -= new EventHandler(OnChildModelChanged);
                }
                _BaseLayerDefinition = value;
                OnPropertyChanged("BaseLayerDefinition");
                if (_BaseLayerDefinition != null)
                {
                    _BaseLayerDefinition.ModelChanged += new EventHandler(OnChildModelChanged);
                }
            }
        }

        // outputs the XML for this member
        private void AddBaseLayerDefinitionToDom(XmlDocument doc, XmlElement parent)
        {
            // add element only if there is a non-default or required value
            if (_BaseLayerDefinition != null)
            {
                // The element name comes from the runtime type name after the last '.'. Any other
                // type leaves elementName empty, and CreateElement throws on an empty name.
                string clsName = this.BaseLayerDefinition.ToString();
                clsName = clsName.Substring(clsName.LastIndexOf(".") + 1);

                string elementName = "";
                switch (clsName)
                {
                    case "VectorLayerDefinition":
                        elementName = "VectorLayerDefinition"; break;
                    case "DrawingLayerDefinition":
                        elementName = "DrawingLayerDefinition"; break;
                    case "GridLayerDefinition":
                        elementName = "GridLayerDefinition"; break;
                }

                XmlElement node = doc.CreateElement(elementName, "");
                parent.AppendChild(node);
                _BaseLayerDefinition.AddToDom(doc, node);
            }
        }

        // creates a new instance from the specified node
        private void CreateVectorLayerDefinition(XmlNode node)
        {
            this.BaseLayerDefinition = new VectorLayerDefinition(node);
        }
        // creates a new instance from the specified node
        private void CreateDrawingLayerDefinition(XmlNode node)
        {
            this.BaseLayerDefinition = new DrawingLayerDefinition(node);
        }
        // creates a new instance from the specified node
        private void CreateGridLayerDefinition(XmlNode node)
        {
            this.BaseLayerDefinition = new GridLayerDefinition(node);
        }
        #endregion

    }
}
