using System;
using System.Collections.Generic;
using System.Xml;
using System.Collections.Specialized;
using System.ComponentModel;

namespace Autodesk.Gis.ObjectModels.WatermarkDefinition
{
	/// <summary>
	/// An abstract base class for all objects in this library
	/// </summary>
	public abstract class WatermarkDefinitionObject : INotifyPropertyChanged
	{
		/// <summary>
		/// The model changed event is fired when an object in the DOM has changed - this is fired
		/// regardless if the change was to this object or a child object.
		/// Classes "higher up" the tree will be able to differentiate if the change was to their 
		/// own direct properties or to some property in a child object by comparing the sender
		/// to their own properties.
		/// </summary>
		public event EventHandler ModelChanged;
		/// <summary>
		/// The property changed event is fired for properties that are native to the object.
		/// </summary>
		public event PropertyChangedEventHandler PropertyChanged;

		/// <summary>
		/// Creates the object and initializes its complex members.
		/// </summary>
		public WatermarkDefinitionObject()
		{
			// This runs the virtual override before the derived constructor body, so defaults such
			// as Content, Appearance and Position already exist when parsing starts. Derived field
			// initializers have already run by then, but derived constructor bodies have not.
			InitializeComplexMembers();
		}

		/// <summary>
		/// Creates the object and initializes its complex members.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		public WatermarkDefinitionObject(XmlNode node)
		{
			// The node is not read here. Derived constructors parse it after this call and replace
			// the defaults created by InitializeComplexMembers.
			InitializeComplexMembers();
		}

		/// <summary>
		/// Adds the object to a DOM node
		/// </summary>
		/// <param name="doc">The DOM document that the node will belong to.  This is used
		/// to ensure that the namespace is properly added</param>
		/// <param name="node">The DOM node to add the object to.</param>
		public abstract void AddToDom(XmlDocument doc, XmlElement node);

		/// <summary>
		/// Clones the object
		/// </summary>
		/// <returns>A clone representing an exact copy of this object</returns>
		public abstract WatermarkDefinitionObject Clone();

		/// <summary>
		/// Serializes the model to an XML string.
		/// This can be used to pass data across the wire since ObjectModel objects
		/// themselves are not serializable.
		/// </summary>
		/// <returns>A string containing the objects contents in XML format</returns>
		public string ToXml()
		{
			XmlDocument doc = new XmlDocument();
			// The element name is the text after the last dot of the full type name, so
			// "…WatermarkDefinition.XYPosition" gives "XYPosition". A nested type keeps its "+"
			// separated outer name.
			string name = this.GetType().ToString().Substring(this.GetType().ToString().LastIndexOf('.') + 1);
			XmlElement node = doc.CreateElement(name);
			doc.AppendChild(node);
			// The element is attached to the document before AddToDom runs, so children are
			// created and appended in the same document.
			this.AddToDom(doc, node);
			System.IO.StringWriter writer = new System.IO.StringWriter();
			XmlTextWriter writerXml = new XmlTextWriter(writer);
			doc.WriteTo(writerXml);
			return writer.ToString();
		}

        /// <summary>
        /// Use this method to raise the property changed event
        /// </summary>
        /// <param name="info"></param>
        protected void OnPropertyChanged(string info)
        {
            // One args object is shared by both events. ModelChanged carries this object as
            // sender, which lets parents tell a direct property change from one deeper in the
            // tree.
            PropertyChangedEventArgs args = new PropertyChangedEventArgs(info);
            if (PropertyChanged != null)
                PropertyChanged(this, args);
            if (ModelChanged != null)
                ModelChanged(this, args);
        }

		/// <summary>
		/// Overrides create the child objects every new instance starts with. Each override calls
		/// the base first, so defaults from every level are created.
		/// </summary>
		protected virtual void InitializeComplexMembers()
		{
		}

        /// <summary>
        /// Use this method to register a child collection that you are creating
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param>
        protected void OnCollectionChanged(object sender, NotifyCollectionChangedEventArgs args)
        {
            // Only Add and Remove change subscriptions. For other actions the existing child
            // handlers are left as they are, and only the event below is forwarded.
            if(args.Action == NotifyCollectionChangedAction.Add)
            {
                // A new handler instance removes the same subscription because delegates compare
                // equal by target and method.
                foreach(WatermarkDefinitionObject item in args.NewItems)
                    item.ModelChanged += new EventHandler(OnChildModelChanged);
            }
            else if(args.Action == NotifyCollectionChangedAction.Remove)
            {
                foreach(WatermarkDefinitionObject item in args.OldItems)
                    item.ModelChanged -= new EventHandler(OnChildModelChanged);
            }

            // The collection, not this object, is passed on as sender, together with the
            // collection args.
            if (ModelChanged != null)
                ModelChanged(sender, args);
        }

        /// <summary>
        /// Use this method to register a child that you are creating
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param>
        protected void OnChildModelChanged(object sender, EventArgs args)
        {
            // The original sender is kept as the event bubbles up, so every ancestor sees the
            // object that actually changed.
            if (ModelChanged != null)
                ModelChanged(sender, args);
        }

	}

	/// <summary>
	/// WatermarkDefinitionObject for an element of type Position2.
	/// </summary>
	public class Position2 : WatermarkDefinitionObject
	{
				/// <summary>
				/// Holds either an XYPosition or a TilePosition. The element name written for it
				/// depends on which of the two it is.
				/// </summary>
				private Position _Position;
		
		/// <summary>
		/// Creates a Position2 WatermarkDefinitionObject.
		/// </summary>
		public Position2()
		{
		}
	
		/// <summary>
		/// Creates a Position2 WatermarkDefinitionObject.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		public Position2(XmlNode node) : base(node)
		{
			// Children with other names are skipped. If both XYPosition and TilePosition appear,
			// the last one read wins, because each one replaces Position through the setter.
			for(XmlNode xmlChild = node.FirstChild; xmlChild != null; xmlChild = xmlChild.NextSibling)
			{
				switch(xmlChild.Name)
				{
					case "XYPosition" :
						CreateXYPosition(xmlChild);
						break;
					case "TilePosition" :
						CreateTilePosition(xmlChild);
						break;
					default:
						break;
				}
			}
		}
	
		/// <summary>
		/// Adds the object to a DOM node
		/// </summary>
		/// <param name="doc">The DOM document that the node will belong to.  This is used
		/// to ensure that the namespace is properly added</param>
		/// <param name="node">The DOM node to add the object to.</param>
		public override void AddToDom(XmlDocument doc, XmlElement node)
		{
			AddPositionToDom(doc, node);
		}

		/// <summary>
		/// Clones the object
		/// </summary>
		/// <returns>A clone representing an exact copy of this object</returns>
		public override WatermarkDefinitionObject Clone()
		{
			// Cloning goes through XML, so the copy has no event subscribers and keeps only what
			// AddToDom writes.
			XmlDocument doc = new XmlDocument();
			XmlElement node = doc.CreateElement("Position2");
			doc.AppendChild(node);
			AddToDom(doc, node);
			return new Position2(node);
		}
		
		/// <summary>
		/// Gets/sets the Position element
		/// </summary>
		public Position Position
		{
			get { return _Position; }
			set
			{
                // The old child is unhooked before the field is replaced. Otherwise its later
                // changes would still bubble up through this object.
                if (_Position != null)
                    _Position.ModelChanged -= new EventHandler(OnChildModelChanged);
				_Position = value;
                // Listeners are told about the change before the new child is hooked, so they see
                // the new value.
                OnPropertyChanged("Position");
                if (_Position != null)
                    _Position.ModelChanged += new EventHandler(OnChildModelChanged);
			}
		}
		
		/// <summary>
		/// Adds the _Position element to a DOM node
		/// </summary>
		/// <param name="doc">The DOM document that the node will belong to.  This is used to 
		/// ensure that the namespace is properly added</param>
		/// <param name="parent">The DOM node to add the element to</param>
		private void AddPositionToDom(XmlDocument doc, XmlElement parent)
		{
			if(_Position != null)
			{
				// This relies on the default ToString returning the full type name. The text after
				// the last dot picks the element name.
				string typeName = this.Position.ToString();
				typeName = typeName.Substring(typeName.LastIndexOf(".") + 1);
				// The name is set only for the two known subtypes.
				string elemName = "";
				switch(typeName)
				{
					case "XYPosition" :
						elemName = "XYPosition";
						break;
					case "TilePosition" :
						elemName = "TilePosition";
						break;
					default:
						break;
				}
				// The element name tells the reader which subtype to build. Position2(XmlNode)
				// looks at the same two names.
				XmlElement elem = doc.CreateElement(elemName);
				parent.AppendChild(elem);
				_Position.AddToDom(doc, elem);
			}
		}
		
		/// <summary>
		/// Creates a XYPosition object for the element.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		private void CreateXYPosition(XmlNode node)
		{
			// Assigning through the property, not the field, keeps the child's ModelChanged wired
			// to this object.
			this.Position = new XYPosition(node);
		}
		
		/// <summary>
		/// Creates a TilePosition object for the element.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		private void CreateTilePosition(XmlNode node)
		{
			this.Position = new TilePosition(node);
		}
	}

	/// <summary>
	/// WatermarkDefinitionObject for an element of type WatermarkDefinition.
	/// </summary>
	public class WatermarkDefinition : WatermarkDefinitionObject
	{
		/// <summary>
		/// Content, Appearance and Position are created in InitializeComplexMembers, so a new
		/// definition is never missing them unless a caller assigns null.
		/// </summary>
		private Content _Content;
		private WatermarkAppearance _Appearance;
		private Position2 _Position;
		/// <summary>
		/// ExtendedData1 is not required and defaults to empty, so by default it is written only
		/// when it holds text.
		/// </summary>
		private bool _ExtendedData1_Required = false;
		private string _ExtendedData1 = "";
	
		/// <summary>
		/// Creates a WatermarkDefinition WatermarkDefinitionObject.
		/// </summary>
		public WatermarkDefinition()
		{
		}
	
		/// <summary>
		/// Creates a WatermarkDefinition WatermarkDefinitionObject.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		public WatermarkDefinition(XmlNode node) : base(node)
		{
			// Elements appear in the order the document gives. An unknown element is ignored, and
			// a repeated one replaces the earlier value.
			for(XmlNode xmlChild = node.FirstChild; xmlChild != null; xmlChild = xmlChild.NextSibling)
			{
				switch(xmlChild.Name)
				{
					case "Content" :
						CreateContent(xmlChild);
						break;
					case "Appearance" :
						CreateAppearance(xmlChild);
						break;
					case "Position" :
						CreatePosition(xmlChild);
						break;
					case "ExtendedData1" :
						CreateExtendedData1(xmlChild);
						break;
					default:
						break;
				}
			}
		}

		/// <summary>
		/// The base is called first so that any defaults set by ancestors exist before these are
		/// created.
		/// </summary>
		protected override void InitializeComplexMembers()
		{
			base.InitializeComplexMembers();
			Content = new Content();
			Appearance = new WatermarkAppearance();
			Position = new Position2();
		}
	
		/// <summary>
		/// Creates a new watermark definition from a watermark definition XML string
		/// constructed in memory.  Assumes string is valid.  Parses in new XmlDocument.
		/// </summary>
		/// <param name="xml">A string containing the XML with which to initialize</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the string
		/// </exception>
		public WatermarkDefinition(string xml) : this(RootNodeFromXml(xml))
		{
		}
		
		/// <summary>
		/// Only top-level siblings are searched, which skips the XML declaration, comments and
		/// processing instructions before the root element.
		/// </summary>
		private static XmlNode RootNodeFromXml(string xml)
		{
			XmlDocument doc = new XmlDocument();
			// With no resolver, external DTDs and entities are not fetched while the string is
			// loaded.
			doc.XmlResolver = null;
			// LoadXml throws XmlException on malformed input before any model object is built.
			doc.LoadXml(xml);
			XmlNode node = doc.FirstChild;
			while ((node != null) && (node.Name != "WatermarkDefinition")) node = node.NextSibling;
			// A well-formed document whose root has another name is rejected here.
			if (node == null) throw new Exception("Could not find WatermarkDefinition element in XML string.");
			return node;
		}
	
		/// <summary>
		/// Serializes the entire watermarkdefinition object as XML and includes namespace definitions.
		/// </summary>
		/// <returns>A string containing the XML for the watermarkdefinition.</returns>
		public string Serialize(bool indent)
		{
			XmlDocument doc = new XmlDocument();
			// The declaration is added as a processing instruction so the output starts with the
			// UTF-8 header. The text writer does not change that header to match the StringWriter
			// encoding.
			XmlProcessingInstruction decl = doc.CreateProcessingInstruction("xml", "version=\"1.0\" encoding=\"UTF-8\"");
			doc.AppendChild(decl);
			XmlElement node = doc.CreateElement("WatermarkDefinition");
			doc.AppendChild(node);
			// Children are written first, and the root attributes are set afterwards on the same
			// element. Attribute order on an element does not change the meaning of the XML.
			AddToDom(doc, node);
			node.SetAttribute("xmlns:xsi", "http://www.w3.org/2001/XMLSchema-instance");
			node.SetAttribute("xmlns:xsd", "http://www.w3.org/2001/XMLSchema");
			// This is explit because the "prefix:name" syntax used by the SetAttribute method would cause
			// default prefix of "ns0" to be used for the xmlns namespace for xsi.  Oddly, both of these 
			// statements are necessary, SetAttribute does add the namespace declaration to the node, and,
			// somehow, if you set the namespace to "http://www.w3.org/2000/xmlns/" that causes the xmlns
			// attribute to be written as such.  The reason you can't just call SetAttribute the first time
			// "xsi:noNamespaceSchemaLocation" is that it doesn't know about the noNamespaceSchemaLocation
			// schema location that should be associated with xsi.  If you create the attribute in your
			// own doc then it doesn't know that the doc that is going to contain that attribute is assoicated
			// with the http://www.w3.org/2000/xmlns/ namespace and so sees xsi as a new prefix and which
			// causes the prefix to get changed to ns0 when it is written to a string.
			XmlAttribute attr = doc.CreateAttribute("xsi:noNamespaceSchemaLocation", "http://www.w3.org/2001/XMLSchema-instance");
			// This schema file name and the version below must match the schema version of this
			// model.
			attr.Value = "WatermarkDefinition-2.3.0.xsd";
			node.SetAttributeNode(attr);
			// The version attribute is written on every serialize, even if the model was read from
			// another version.
			node.SetAttribute("version", "2.3.0");
			using (System.IO.StringWriter writer = new System.IO.StringWriter())
			{
				using (XmlTextWriter writerXml = new XmlTextWriter(writer))
				{
					// Indentation only changes whitespace between elements. The XML is equivalent
					// either way.
					writerXml.Formatting = indent ? Formatting.Indented : Formatting.None;
					doc.WriteTo(writerXml);
				}
				// The string is read after the XmlTextWriter is disposed, so everything it
				// buffered has been flushed to the StringWriter.
				return writer.ToString();
			}
		}

		/// <summary>
		/// Adds the object to a DOM node
		/// </summary>
		/// <param name="doc">The DOM document that the node will belong to.  This is used
		/// to ensure that the namespace is properly added</param>
		/// <param name="node">The DOM node to add the object to.</param>
		public override void AddToDom(XmlDocument doc, XmlElement node)
		{
			// The write order here sets the element order in the output: Content, Appearance,
			// Position, ExtendedData1.
			AddContentToDom(doc, node, "Content");
			AddAppearanceToDom(doc, node, "Appearance");
			AddPositionToDom(doc, node, "Position");
			AddExtendedData1ToDom(doc, node, "ExtendedData1");
		}

		/// <summary>
		/// Clones the object
		/// </summary>
		/// <returns>A clone representing an exact copy of this object</returns>
		public override WatermarkDefinitionObject Clone()
		{
			// The copy is built by serializing and then parsing again. Subscribers are not copied,
			// and a new tree of child objects is made.
			XmlDocument doc = new XmlDocument();
			XmlElement node = doc.CreateElement("WatermarkDefinition");
			doc.AppendChild(node);
			AddToDom(doc, node);
			return new WatermarkDefinition(node);
		}
		
		/// <summary>
		/// Gets/sets the Content element
		/// </summary>
		public Content Content
		{
			get { return _Content; }
			set
			{
                // Unhooking before replacing stops a detached Content from still raising
                // ModelChanged on this definition.
                if (_Content != null)
                    _Content.ModelChanged -= new EventHandler(OnChildModelChanged);
				_Content = value;
				OnPropertyChanged("Content");
                if (_Content != null)
                    _Content.ModelChanged += new EventHandler(OnChildModelChanged);
			}
		}
		
		/// <summary>
		/// Adds the _Content element to a DOM node
		/// </summary>
		/// <param name="doc">The DOM document that the node will belong to.  This is used to 
		/// ensure that the namespace is properly added</param>
		/// <param name="parent">The DOM node to add the element to</param>
		/// <param name="name">Name of the element to add</param>
		private void AddContentToDom(XmlDocument doc, XmlElement parent, string name)
		{
			// A null Content writes no element. Reading that back leaves the default Content from
			// InitializeComplexMembers.
			if(_Content != null)
			{
				XmlElement elem = doc.CreateElement(name);
				parent.AppendChild(elem);
				_Content.AddToDom(doc, elem);
			}
		}
		
		/// <summary>
		/// Creates a Content object for the element.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		private void CreateContent(XmlNode node)
		{
			// Construction of the child object fails on invalid data, and the exception propagates
			// out of the WatermarkDefinition constructor.
			this.Content = new Content(node);
		}
		
		/// <summary>
		/// Gets/sets the Appearance element
		/// </summary>
		public WatermarkAppearance Appearance
		{
			get { return _Appearance; }
			set
			{
                if (_Appearance != null)
                    _Appearance.ModelChanged -= new EventHandler(OnChildModelChanged);
				_Appearance = value;
				OnPropertyChanged("Appearance");
                if (_Appearance != null)
                    _Appearance.ModelChanged += new EventHandler(OnChildModelChanged);
			}
		}
		
		/// <summary>
		/// Adds the _Appearance element to a DOM node
		/// </summary>
		/// <param name="doc">The DOM document that the node will belong to.  This is used to 
		/// ensure that the namespace is properly added</param>
		/// <param name="parent">The DOM node to add the element to</param>
		/// <param name="name">Name of the element to add</param>
		private void AddAppearanceToDom(XmlDocument doc, XmlElement parent, string name)
		{
			// A null Appearance writes nothing. Reading it back gives a default
			// WatermarkAppearance.
			if(_Appearance != null)
			{
				XmlElement elem = doc.CreateElement(name);
				parent.AppendChild(elem);
				_Appearance.AddToDom(doc, elem);
			}
		}
		
		/// <summary>
		/// Creates a WatermarkAppearance object for the element.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		private void CreateAppearance(XmlNode node)
		{
			this.Appearance = new WatermarkAppearance(node);
		}
		
		/// <summary>
		/// Gets/sets the Position element
		/// </summary>
		public Position2 Position
		{
			get { return _Position; }
			set
			{
                if (_Position != null)
                    _Position.ModelChanged -= new EventHandler(OnChildModelChanged);
				_Position = value;
				OnPropertyChanged("Position");
                if (_Position != null)
                    _Position.ModelChanged += new EventHandler(OnChildModelChanged);
			}
		}
		
		/// <summary>
		/// Adds the _Position element to a DOM node
		/// </summary>
		/// <param name="doc">The DOM document that the node will belong to.  This is used to 
		/// ensure that the namespace is properly added</param>
		/// <param name="parent">The DOM node to add the element to</param>
		/// <param name="name">Name of the element to add</param>
		private void AddPositionToDom(XmlDocument doc, XmlElement parent, string name)
		{
			// A null Position writes nothing. Reading it back gives a new Position2 with no inner
			// position.
			if(_Position != null)
			{
				XmlElement elem = doc.CreateElement(name);
				parent.AppendChild(elem);
				_Position.AddToDom(doc, elem);
			}
		}
		
		/// <summary>
		/// Creates a Position2 object for the element.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		private void CreatePosition(XmlNode node)
		{
			this.Position = new Position2(node);
		}
		
		/// <summary>
		/// Gets/sets the ExtendedData1 element
		/// </summary>
		public string ExtendedData1
		{
			get { return _ExtendedData1; }
			set
			{
				// No change of listeners is needed because a string has no child events.
				_ExtendedData1 = value;
				OnPropertyChanged("ExtendedData1");
			}
		}
		
		/// <summary>
		/// Adds the _ExtendedData1 element to a DOM node
		/// </summary>
		/// <param name="doc">The DOM document that the node will belong to.  This is used to 
		/// ensure that the namespace is properly added</param>
		/// <param name="parent">The DOM node to add the element to</param>
		/// <param name="name">Name of the element to add</param>
		private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
		{
			// An empty string is omitted unless the element is required.
			if(_ExtendedData1_Required || (_ExtendedData1 != ""))
			{
				XmlElement elem = doc.CreateElement(name);
				// The value is raw markup, not text. Setting InnerXml parses it, so text that is
				// not well-formed markup throws here.
				elem.InnerXml = _ExtendedData1;
				parent.AppendChild(elem);
			}
		}
		
		/// <summary>
		/// Creates a ExtendedData1 object for the element.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		private void CreateExtendedData1(XmlNode node)
		{
			// Child markup is kept as a string, so extension content passes through unchanged
			// without being modeled.
			this.ExtendedData1 = node.InnerXml;
		}
	}

	/// <summary>
	/// WatermarkDefinitionObject for an element of type PositionOverride.
	/// </summary>
	public class PositionOverride : WatermarkDefinitionObject
	{
				/// <summary>
				/// Same layout as Position2: exactly one Position subtype, written under its own
				/// type name.
				/// </summary>
				private Position _Position;
		
		/// <summary>
		/// Creates a PositionOverride WatermarkDefinitionObject.
		/// </summary>
		public PositionOverride()
		{
		}
	
		/// <summary>
		/// Creates a PositionOverride WatermarkDefinitionObject.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		public PositionOverride(XmlNode node) : base(node)
		{
			// Unknown children are ignored. A later XYPosition or TilePosition replaces an earlier
			// one.
			for(XmlNode xmlChild = node.FirstChild; xmlChild != null; xmlChild = xmlChild.NextSibling)
			{
				switch(xmlChild.Name)
				{
					case "XYPosition" :
						CreateXYPosition(xmlChild);
						break;
					case "TilePosition" :
						CreateTilePosition(xmlChild);
						break;
					default:
						break;
				}
			}
		}
	
		/// <summary>
		/// Adds the object to a DOM node
		/// </summary>
		/// <param name="doc">The DOM document that the node will belong to.  This is used
		/// to ensure that the namespace is properly added</param>
		/// <param name="node">The DOM node to add the object to.</param>
		public override void AddToDom(XmlDocument doc, XmlElement node)
		{
			AddPositionToDom(doc, node);
		}

		/// <summary>
		/// Clones the object
		/// </summary>
		/// <returns>A clone representing an exact copy of this object</returns>
		public override WatermarkDefinitionObject Clone()
		{
			// Round-trips through XML under a "PositionOverride" root, so listeners are not
			// carried over.
			XmlDocument doc = new XmlDocument();
			XmlElement node = doc.CreateElement("PositionOverride");
			doc.AppendChild(node);
			AddToDom(doc, node);
			return new PositionOverride(node);
		}
		
		/// <summary>
		/// Gets/sets the Position element
		/// </summary>
		public Position Position
		{
			get { return _Position; }
			set
			{
                // The old position is unhooked before the new one is hooked, so changes are never
                // forwarded from both.
                if (_Position != null)
                    _Position.ModelChanged -= new EventHandler(OnChildModelChanged);
				_Position = value;
                OnPropertyChanged("Position");
                if (_Position != null)
                    _Position.ModelChanged += new EventHandler(OnChildModelChanged);
			}
		}
		
		/// <summary>
		/// Adds the _Position element to a DOM node
		/// </summary>
		/// <param name="doc">The DOM document that the node will belong to.  This is used to 
		/// ensure that the namespace is properly added</param>
		/// <param name="parent">The DOM node to add the element to</param>
		private void AddPositionToDom(XmlDocument doc, XmlElement parent)
		{
			if(_Position != null)
			{
				// The element name comes from the runtime type name of the position.
				string typeName = this.Position.ToString();
				typeName = typeName.Substring(typeName.LastIndexOf(".") + 1);
				string elemName = "";
				switch(typeName)
				{
					case "XYPosition" :
						elemName = "XYPosition";
						break;
					case "TilePosition" :
						elemName = "TilePosition";
						break;
					default:
						break;
				}
				// The element name must be one that PositionOverride(XmlNode) recognizes, or the
				// position is lost when read back.
				XmlElement elem = doc.CreateElement(elemName);
				parent.AppendChild(elem);
				_Position.AddToDom(doc, elem);
			}
		}
		
		/// <summary>
		/// Creates a XYPosition object for the element.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		private void CreateXYPosition(XmlNode node)
		{
			this.Position = new XYPosition(node);
		}
		
		/// <summary>
		/// Creates a TilePosition object for the element.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		private void CreateTilePosition(XmlNode node)
		{
			this.Position = new TilePosition(node);
		}
	}

	/// <summary>
	/// WatermarkDefinitionObject for an element of type Position.
	/// </summary>
	public abstract class Position : WatermarkDefinitionObject
	{
		/// <summary>
		/// Creates a Position WatermarkDefinitionObject.
		/// </summary>
		public Position()
		{
		}

		/// <summary>
		/// Creates a Position WatermarkDefinitionObject.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		public Position(XmlNode node) : base(node)
		{
		}

		/// <summary>
		/// Adds the object to a DOM node
		/// </summary>
		/// <param name="doc">The DOM document that the node will belong to.  This is used
		/// to ensure that the namespace is properly added</param>
		/// <param name="node">The DOM node to add the object to.</param>
		public override void AddToDom(XmlDocument doc, XmlElement node)
		{
		}
	}

	/// <summary>
	/// WatermarkDefinitionObject for an element of type XYPosition.
	/// </summary>
	public class XYPosition : Position
	{
		/// <summary>
		/// Both axes are created in InitializeComplexMembers, so a new XYPosition has centered,
		/// zero-offset positions measured in points.
		/// </summary>
		private HorizontalPosition _XPosition;
		private VerticalPosition _YPosition;
	
		/// <summary>
		/// Creates a XYPosition WatermarkDefinitionObject.
		/// </summary>
		public XYPosition()
		{
		}
	
		/// <summary>
		/// Creates a XYPosition WatermarkDefinitionObject.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		public XYPosition(XmlNode node) : base(node)
		{
			// XPosition and YPosition replace the defaults. An axis missing from the XML keeps its
			// default.
			for(XmlNode xmlChild = node.FirstChild; xmlChild != null; xmlChild = xmlChild.NextSibling)
			{
				switch(xmlChild.Name)
				{
					case "XPosition" :
						CreateXPosition(xmlChild);
						break;
					case "YPosition" :
						CreateYPosition(xmlChild);
						break;
					default:
						break;
				}
			}
		}

		/// <summary>
		/// Runs from the base constructor, before the parsing loop in this constructor.
		/// </summary>
		protected override void InitializeComplexMembers()
		{
			base.InitializeComplexMembers();
			XPosition = new HorizontalPosition();
			YPosition = new VerticalPosition();
		}
	
		/// <summary>
		/// Adds the object to a DOM node
		/// </summary>
		/// <param name="doc">The DOM document that the node will belong to.  This is used
		/// to ensure that the namespace is properly added</param>
		/// <param name="node">The DOM node to add the object to.</param>
		public override void AddToDom(XmlDocument doc, XmlElement node)
		{
			// The abstract Position writes nothing today. The call keeps any content the base
			// might write first.
			base.AddToDom(doc, node);
			AddXPositionToDom(doc, node, "XPosition");
			AddYPositionToDom(doc, node, "YPosition");
		}

		/// <summary>
		/// Clones the object
		/// </summary>
		/// <returns>A clone representing an exact copy of this object</returns>
		public override WatermarkDefinitionObject Clone()
		{
			// The root name does not matter for parsing, because the XmlNode constructor reads
			// only the child elements.
			XmlDocument doc = new XmlDocument();
			XmlElement node = doc.CreateElement("XYPosition");
			doc.AppendChild(node);
			AddToDom(doc, node);
			return new XYPosition(node);
		}
		
		/// <summary>
		/// Gets/sets the XPosition element
		/// </summary>
		public HorizontalPosition XPosition
		{
			get { return _XPosition; }
			set
			{
                // Unhooking first stops a replaced horizontal position from still reporting
                // changes here.
                if (_XPosition != null)
                    _XPosition.ModelChanged -= new EventHandler(OnChildModelChanged);
				_XPosition = value;
				OnPropertyChanged("XPosition");
                if (_XPosition != null)
                    _XPosition.ModelChanged += new EventHandler(OnChildModelChanged);
			}
		}
		
		/// <summary>
		/// Adds the _XPosition element to a DOM node
		/// </summary>
		/// <param name="doc">The DOM document that the node will belong to.  This is used to 
		/// ensure that the namespace is properly added</param>
		/// <param name="parent">The DOM node to add the element to</param>
		/// <param name="name">Name of the element to add</param>
		private void AddXPositionToDom(XmlDocument doc, XmlElement parent, string name)
		{
			// A null axis writes nothing and reads back as the default axis.
			if(_XPosition != null)
			{
				XmlElement elem = doc.CreateElement(name);
				parent.AppendChild(elem);
				_XPosition.AddToDom(doc, elem);
			}
		}
		
		/// <summary>
		/// Creates a XPosition object for the element.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		private void CreateXPosition(XmlNode node)
		{
			// Assigning through the property hooks the parsed axis into change notification.
			this.XPosition = new HorizontalPosition(node);
		}
		
		/// <summary>
		/// Gets/sets the YPosition element
		/// </summary>
		public VerticalPosition YPosition
		{
			get { return _YPosition; }
			set
			{
                // Same unhook, assign, notify, hook order as XPosition.
                if (_YPosition != null)
                    _YPosition.ModelChanged -= new EventHandler(OnChildModelChanged);
				_YPosition = value;
				OnPropertyChanged("YPosition");
                if (_YPosition != null)
                    _YPosition.ModelChanged += new EventHandler(OnChildModelChanged);
			}
		}
		
		/// <summary>
		/// Adds the _YPosition element to a DOM node
		/// </summary>
		/// <param name="doc">The DOM document that the node will belong to.  This is used to 
		/// ensure that the namespace is properly added</param>
		/// <param name="parent">The DOM node to add the element to</param>
		/// <param name="name">Name of the element to add</param>
		private void AddYPositionToDom(XmlDocument doc, XmlElement parent, string name)
		{
			// A null axis is omitted, and reading back gives the default VerticalPosition.
			if(_YPosition != null)
			{
				XmlElement elem = doc.CreateElement(name);
				parent.AppendChild(elem);
				_YPosition.AddToDom(doc, elem);
			}
		}
		
		/// <summary>
		/// Creates a YPosition object for the element.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		private void CreateYPosition(XmlNode node)
		{
			this.YPosition = new VerticalPosition(node);
		}
	}

	/// <summary>
	/// WatermarkDefinitionObject for an element of type WatermarkAppearance.
	/// </summary>
	public class WatermarkAppearance : WatermarkDefinitionObject
	{
		/// <summary>
		/// Both values default to 0 and are optional, so a value of exactly 0 is not written and
		/// reads back as 0.
		/// </summary>
		private double _Transparency_Default = 0.0;
		private double _Transparency;
		private bool _Transparency_Required = false;
		private double _Rotation_Default = 0.0;
		private double _Rotation;
		private bool _Rotation_Required = false;
	
		/// <summary>
		/// Creates a WatermarkAppearance WatermarkDefinitionObject.
		/// </summary>
		public WatermarkAppearance()
		{
		}
	
		/// <summary>
		/// Creates a WatermarkAppearance WatermarkDefinitionObject.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		public WatermarkAppearance(XmlNode node) : base(node)
		{
			// Children are matched by name only. A missing child keeps the default of 0.
			for(XmlNode xmlChild = node.FirstChild; xmlChild != null; xmlChild = xmlChild.NextSibling)
			{
				switch(xmlChild.Name)
				{
					case "Transparency" :
						CreateTransparency(xmlChild);
						break;
					case "Rotation" :
						CreateRotation(xmlChild);
						break;
					default:
						break;
				}
			}
		}
	
		/// <summary>
		/// Adds the object to a DOM node
		/// </summary>
		/// <param name="doc">The DOM document that the node will belong to.  This is used
		/// to ensure that the namespace is properly added</param>
		/// <param name="node">The DOM node to add the object to.</param>
		public override void AddToDom(XmlDocument doc, XmlElement node)
		{
			// Transparency is written before Rotation. The order follows the schema sequence.
			AddTransparencyToDom(doc, node, "Transparency");
			AddRotationToDom(doc, node, "Rotation");
		}

		/// <summary>
		/// Clones the object
		/// </summary>
		/// <returns>A clone representing an exact copy of this object</returns>
		public override WatermarkDefinitionObject Clone()
		{
			XmlDocument doc = new XmlDocument();
			XmlElement node = doc.CreateElement("WatermarkAppearance");
			doc.AppendChild(node);
			AddToDom(doc, node);
			return new WatermarkAppearance(node);
		}
		
		/// <summary>
		/// Gets/sets the Transparency element
		/// </summary>
		public double Transparency
		{
			get { return _Transparency; }
			set
			{
				_Transparency = value;
				OnPropertyChanged("Transparency");
			}
		}
		
		/// <summary>
		/// Adds the _Transparency element to a DOM node
		/// </summary>
		/// <param name="doc">The DOM document that the node will belong to.  This is used to 
		/// ensure that the namespace is properly added</param>
		/// <param name="parent">The DOM node to add the element to</param>
		/// <param name="name">Name of the element to add</param>
		private void AddTransparencyToDom(XmlDocument doc, XmlElement parent, string name)
		{
			// The element is written only when the value differs from the default. The comparison
			// is exact on the double.
			if(_Transparency_Required || (_Transparency != _Transparency_Default))
			{
				XmlElement elem = doc.CreateElement(name);
				// Invariant formatting always uses a dot as the decimal separator, so 0.5 is
				// written as "0.5" under any culture.
				elem.InnerText = _Transparency.ToString(System.Globalization.NumberFormatInfo.InvariantInfo);
				parent.AppendChild(elem);
			}
		}
		
		/// <summary>
		/// Creates a Transparency object for the element.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		private void CreateTransparency(XmlNode node)
		{
			// Parsing is invariant to match the writer. "0,5" throws FormatException, and empty
			// text throws as well.
			this.Transparency = Double.Parse(node.InnerText, System.Globalization.NumberFormatInfo.InvariantInfo);
		}
		
		/// <summary>
		/// Gets/sets the Rotation element
		/// </summary>
		public double Rotation
		{
			get { return _Rotation; }
			set
			{
				_Rotation = value;
				OnPropertyChanged("Rotation");
			}
		}
		
		/// <summary>
		/// Adds the _Rotation element to a DOM node
		/// </summary>
		/// <param name="doc">The DOM document that the node will belong to.  This is used to 
		/// ensure that the namespace is properly added</param>
		/// <param name="parent">The DOM node to add the element to</param>
		/// <param name="name">Name of the element to add</param>
		private void AddRotationToDom(XmlDocument doc, XmlElement parent, string name)
		{
			// A rotation of exactly 0 is omitted unless required.
			if(_Rotation_Required || (_Rotation != _Rotation_Default))
			{
				XmlElement elem = doc.CreateElement(name);
				// Formatted invariantly, to match the parse in CreateRotation.
				elem.InnerText = _Rotation.ToString(System.Globalization.NumberFormatInfo.InvariantInfo);
				parent.AppendChild(elem);
			}
		}
		
		/// <summary>
		/// Creates a Rotation object for the element.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		private void CreateRotation(XmlNode node)
		{
			// Invalid or empty text throws FormatException, which makes the whole construction
			// fail.
			this.Rotation = Double.Parse(node.InnerText, System.Globalization.NumberFormatInfo.InvariantInfo);
		}
	}

	/// <summary>
	/// WatermarkDefinitionObject for an element of type HorizontalPosition.
	/// </summary>
	public class HorizontalPosition : WatermarkDefinitionObject
	{
		/// <summary>
		/// All three values are required, so Offset, Unit and Alignment are always written, even at
		/// their defaults.
		/// </summary>
		private double _Offset_Default = 0.0;
		private double _Offset;
		private bool _Offset_Required = true;
		private Unit _Unit_Default = Unit.Points;
		/// <summary>
		/// The field starts at the default so that an XML without Unit gives Points.
		/// </summary>
		private Unit _Unit = Unit.Points;
		private bool _Unit_Required = true;
		private WatermarkHorizontalAlignment _Alignment_Default = WatermarkHorizontalAlignment.Center;
		/// <summary>
		/// An XML without Alignment gives Center.
		/// </summary>
		private WatermarkHorizontalAlignment _Alignment = WatermarkHorizontalAlignment.Center;
		private bool _Alignment_Required = true;
	
		/// <summary>
		/// Creates a HorizontalPosition WatermarkDefinitionObject.
		/// </summary>
		public HorizontalPosition()
		{
		}
	
		/// <summary>
		/// Creates a HorizontalPosition WatermarkDefinitionObject.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		public HorizontalPosition(XmlNode node) : base(node)
		{
			// Each recognized child overrides its field. Unrecognized children are skipped.
			for(XmlNode xmlChild = node.FirstChild; xmlChild != null; xmlChild = xmlChild.NextSibling)
			{
				switch(xmlChild.Name)
				{
					case "Offset" :
						CreateOffset(xmlChild);
						break;
					case "Unit" :
						CreateUnit(xmlChild);
						break;
					case "Alignment" :
						CreateAlignment(xmlChild);
						break;
					default:
						break;
				}
			}
		}
	
		/// <summary>
		/// Adds the object to a DOM node
		/// </summary>
		/// <param name="doc">The DOM document that the node will belong to.  This is used
		/// to ensure that the namespace is properly added</param>
		/// <param name="node">The DOM node to add the object to.</param>
		public override void AddToDom(XmlDocument doc, XmlElement node)
		{
			// The write order follows the schema: Offset, Unit, Alignment.
			AddOffsetToDom(doc, node, "Offset");
			AddUnitToDom(doc, node, "Unit");
			AddAlignmentToDom(doc, node, "Alignment");
		}

		/// <summary>
		/// Clones the object
		/// </summary>
		/// <returns>A clone representing an exact copy of this object</returns>
		public override WatermarkDefinitionObject Clone()
		{
			XmlDocument doc = new XmlDocument();
			XmlElement node = doc.CreateElement("HorizontalPosition");
			doc.AppendChild(node);
			AddToDom(doc, node);
			return new HorizontalPosition(node);
		}
		
		/// <summary>
		/// Gets/sets the Offset element
		/// </summary>
		public double Offset
		{
			get { return _Offset; }
			set
			{
				_Offset = value;
				OnPropertyChanged("Offset");
			}
		}
		
		/// <summary>
		/// Adds the _Offset element to a DOM node
		/// </summary>
		/// <param name="doc">The DOM document that the node will belong to.  This is used to 
		/// ensure that the namespace is properly added</param>
		/// <param name="parent">The DOM node to add the element to</param>
		/// <param name="name">Name of the element to add</param>
		private void AddOffsetToDom(XmlDocument doc, XmlElement parent, string name)
		{
			// Because the offset is required, this always writes, including 0.
			if(_Offset_Required || (_Offset != _Offset_Default))
			{
				XmlElement elem = doc.CreateElement(name);
				// Invariant formatting, so the value parses back under any culture.
				elem.InnerText = _Offset.ToString(System.Globalization.NumberFormatInfo.InvariantInfo);
				parent.AppendChild(elem);
			}
		}
		
		/// <summary>
		/// Creates a Offset object for the element.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		private void CreateOffset(XmlNode node)
		{
			// Throws FormatException on text that is not an invariant-culture number.
			this.Offset = Double.Parse(node.InnerText, System.Globalization.NumberFormatInfo.InvariantInfo);
		}
		
		/// <summary>
		/// Gets/sets the Unit element
		/// </summary>
		public Unit Unit
		{
			get { return _Unit; }
			set
			{
				_Unit = value;
				OnPropertyChanged("Unit");
			}
		}
		
		/// <summary>
		/// Adds the _Unit element to a DOM node
		/// </summary>
		/// <param name="doc">The DOM document that the node will belong to.  This is used to 
		/// ensure that the namespace is properly added</param>
		/// <param name="parent">The DOM node to add the element to</param>
		/// <param name="name">Name of the element to add</param>
		private void AddUnitToDom(XmlDocument doc, XmlElement parent, string name)
		{
			// Always true while the unit is required, so the unit is always written.
			if(_Unit_Required || (_Unit != _Unit_Default))
			{
				XmlElement elem = doc.CreateElement(name);
				// The enum member name is written, which is the form Enum.Parse reads back.
				elem.InnerText = _Unit.ToString();
				parent.AppendChild(elem);
			}
		}
		
		/// <summary>
		/// Creates a Unit object for the element.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		private void CreateUnit(XmlNode node)
		{
			// Enum.Parse is case-sensitive here and throws ArgumentException on an unknown name. A
			// numeric string is accepted even if no member has that value.
			this.Unit = (Unit)Enum.Parse(_Unit.GetType(), node.InnerText);
		}
		
		/// <summary>
		/// Gets/sets the Alignment element
		/// </summary>
		public WatermarkHorizontalAlignment Alignment
		{
			get { return _Alignment; }
			set
			{
				_Alignment = value;
				OnPropertyChanged("Alignment");
			}
		}
		
		/// <summary>
		/// Adds the _Alignment element to a DOM node
		/// </summary>
		/// <param name="doc">The DOM document that the node will belong to.  This is used to 
		/// ensure that the namespace is properly added</param>
		/// <param name="parent">The DOM node to add the element to</param>
		/// <param name="name">Name of the element to add</param>
		private void AddAlignmentToDom(XmlDocument doc, XmlElement parent, string name)
		{
			// Always written while required.
			if(_Alignment_Required || (_Alignment != _Alignment_Default))
			{
				XmlElement elem = doc.CreateElement(name);
				// The member name is written, so renaming an enum member changes the XML format.
				elem.InnerText = _Alignment.ToString();
				parent.AppendChild(elem);
			}
		}
		
		/// <summary>
		/// Creates a Alignment object for the element.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		private void CreateAlignment(XmlNode node)
		{
			// Parsed by member name, case-sensitive. An unknown name throws.
			this.Alignment = (WatermarkHorizontalAlignment)Enum.Parse(_Alignment.GetType(), node.InnerText);
		}
	}

	/// <summary>
	/// WatermarkDefinitionObject for an element of type WatermarkInstanceCollection.
	/// </summary>
	public class WatermarkInstanceCollection : WatermarkDefinitionObject
	{
		/// <summary>
		/// The collection is created in InitializeComplexMembers and hooked through the setter, so
		/// items added while parsing are subscribed as they arrive.
		/// </summary>
		private WatermarkCollection _Watermarks;
	
		/// <summary>
		/// Creates a WatermarkInstanceCollection WatermarkDefinitionObject.
		/// </summary>
		public WatermarkInstanceCollection()
		{
		}
	
		/// <summary>
		/// Creates a WatermarkInstanceCollection WatermarkDefinitionObject.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		public WatermarkInstanceCollection(XmlNode node) : base(node)
		{
			// Every "Watermark" child is appended in document order. Duplicates are kept, not
			// replaced.
			for(XmlNode xmlChild = node.FirstChild; xmlChild != null; xmlChild = xmlChild.NextSibling)
			{
				switch(xmlChild.Name)
				{
					case "Watermark" :
						CreateWatermark(xmlChild);
						break;
					default:
						break;
				}
			}
		}

		protected override void InitializeComplexMembers()
		{
			base.InitializeComplexMembers();
			// Assigning through the property subscribes to CollectionChanged before any item is
			// added.
			Watermarks = new WatermarkCollection();
		}
	
		/// <summary>
		/// Adds the object to a DOM node
		/// </summary>
		/// <param name="doc">The DOM document that the node will belong to.  This is used
		/// to ensure that the namespace is properly added</param>
		/// <param name="node">The DOM node to add the object to.</param>
		public override void AddToDom(XmlDocument doc, XmlElement node)
		{
			// Each item gets its own "Watermark" element. An empty collection writes nothing.
			AddWatermarksToDom(doc, node, "Watermark");
		}

		/// <summary>
		/// Clones the object
		/// </summary>
		/// <returns>A clone representing an exact copy of this object</returns>
		public override WatermarkDefinitionObject Clone()
		{
			// The round trip rebuilds every watermark, so the clone shares no item objects with
			// the source.
			XmlDocument doc = new XmlDocument();
			XmlElement node = doc.CreateElement("WatermarkInstanceCollection");
			doc.AppendChild(node);
			AddToDom(doc, node);
			return new WatermarkInstanceCollection(node);
		}
		
		/// <summary>
		/// Gets/sets the Watermarks element
		/// </summary>
		public WatermarkCollection Watermarks
		{
			get { return _Watermarks; }
			set
			{
                // The old collection is unhooked, so edits to it no longer reach this object's
                // listeners.
                if (_Watermarks != null)
                    _Watermarks.CollectionChanged -= new NotifyCollectionChangedEventHandler(OnCollectionChanged);
                _Watermarks = value;
                OnPropertyChanged("Watermark");
                if (_Watermarks != null)
                    _Watermarks.CollectionChanged += new NotifyCollectionChangedEventHandler(OnCollectionChanged);
			}
		}
		
		/// <summary>
		/// Adds the _Watermarks element to a DOM node
		/// </summary>
		/// <param name="doc">The DOM document that the node will belong to.  This is used to 
		/// ensure that the namespace is properly added</param>
		/// <param name="parent">The DOM node to add the elements to</param>
		/// <param name="name">Name of the element to add</param>
		private void AddWatermarksToDom(XmlDocument doc, XmlElement parent, string name)
		{
			// Items are written in collection order, which is the order they are read back in.
			foreach(Watermark child in _Watermarks)
			{
				XmlElement elem = doc.CreateElement(name);
				parent.AppendChild(elem);
				child.AddToDom(doc, elem);
			}
		}
		
		/// <summary>
		/// Creates a Watermark object for the element.
		/// </summary>
		/// <param name="node">The XmlNode to initialize from</param>
		/// <exception cref="User:Exception">
		/// Construction of the object will fail if any invalid values are found in the data in the XmlNode
		/// </exception>
		private void CreateWatermark(XmlNode node)
		{
			// Adding through the collection raises CollectionChanged, and OnCollectionChanged
			// subscribes to the new watermark's ModelChanged.
			this._Watermarks.Add(new Watermark(node));
		}
	}
}
