/*
 * Maps a DrawingSource XML element to an object with a source name, a coordinate space and a list
 * of sheets, and maps the object back to XML. Reading walks the element's children by name and
 * hands each one to a Create method, skipping unknown names. Writing goes through AddToDom, which
 * emits SourceName, then CoordinateSpace, then one Sheet element per sheet, in that order.
 * Serialize wraps that output in a full document with an XML declaration and schema attributes.
 * Clone copies the object by writing it to a DOM and reading it back.
 */
using System;
using System.Xml;
using System.IO;
using System.Collections.Specialized;
using System.Windows;

namespace Autodesk.Gis.ObjectModels.DrawingSource
{
	public class DrawingSource : DrawingSourceObject
	{
		public DrawingSource() : base()
		{
		}

		/// <summary>
		/// The base constructor has already run InitializeComplexMembers, so Sheets holds an empty
		/// collection before any Sheet child is added. A repeated SourceName or CoordinateSpace
		/// element overwrites the earlier value, while each Sheet element appends a sheet.
		/// </summary>
		public DrawingSource(XmlNode node) : base(node)
		{
			for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
			{
				switch (child.Name)
				{
					case "SourceName" : CreateSourceName(child);
					break;
					case "CoordinateSpace" : CreateCoordinateSpace(child);
					break;
					case "Sheet" : CreateSheet(child);
					break;
					default: break;
				}
			}
		}

		protected override void InitializeComplexMembers()
		{
			base.InitializeComplexMembers();
			this.Sheets = new SheetCollection();
		}

		/// <summary>
		/// Chains to the node constructor once the DrawingSource element has been located in the
		/// string.
		/// </summary>
		public DrawingSource(string xml) : this(RootNodeFromXml(xml))
		{
		}

		/// <summary>
		/// Searches only the document's top-level nodes, stepping over a leading declaration or
		/// comment, and throws if none is named DrawingSource. With the resolver set to null,
		/// external resources named in the XML are not fetched during loading.
		/// </summary>
		private static XmlNode RootNodeFromXml(string xml)
		{
			XmlDocument doc = new XmlDocument();
			doc.XmlResolver = null;
			doc.LoadXml(xml);

			XmlNode node = doc.FirstChild;
			while (node != null && node.Name != "DrawingSource") node = node.NextSibling;
			if (node == null) throw new System.Exception("Could not find DrawingSource element in XML string.");
			return node;
		}

		/// <summary>
		/// The declaration is appended before the root element so it is written first. The
		/// namespace and schema attributes are set after AddToDom has filled the element. The
		/// indent flag selects indented or single-line output.
		/// </summary>
		public string Serialize(bool indent)
		{
			XmlDocument doc = new XmlDocument();
			XmlProcessingInstruction xmlProcInst = doc.CreateProcessingInstruction("xml", "version=\"1.0\" encoding=\"UTF-8\"");
			doc.AppendChild(xmlProcInst);
			XmlElement node = doc.CreateElement("DrawingSource");
			doc.AppendChild(node);
			this.AddToDom(doc, node);

			node.SetAttribute("xmlns:xsi", "http://www.w3.org/2001/XMLSchema-instance");
			node.SetAttribute("xmlns:xsd", "http://www.w3.org/2001/XMLSchema");
			XmlAttribute schemaAttr = doc.CreateAttribute("xsi:noNamespaceSchemaLocation", "http://www.w3.org/2001/XMLSchema-instance");
			schemaAttr.Value = "DrawingSource-1.0.0.xsd";
			node.SetAttributeNode(schemaAttr);

			StringWriter writer = new StringWriter();
			XmlTextWriter xmlWriter = new XmlTextWriter(writer);
			xmlWriter.Formatting = indent ? Formatting.Indented : Formatting.None;
			doc.WriteTo(xmlWriter);

			return writer.ToString();
		}

		public override void AddToDom(XmlDocument doc, XmlElement node)
		{
			AddSourceNameToDom(doc, node, "SourceName");
			AddCoordinateSpaceToDom(doc, node, "CoordinateSpace");
			AddSheetsToDom(doc, node, "Sheet");
		}

		/// <summary>
		/// Values left out of the DOM because they equal their defaults come back as those defaults
		/// in the new object, so the copy matches. Event subscribers are not carried over.
		/// </summary>
		public override DrawingSourceObject Clone()
		{
			XmlDocument doc = new XmlDocument();
			XmlElement node = doc.CreateElement("DrawingSource");
			doc.AppendChild(node);
			this.AddToDom(doc, node);
			return new DrawingSource(node);
		}

		private string _SourceName_Default = "";
		private string _SourceName = "";
		private bool _SourceName_Required = true;

		public string SourceName
		{
			get { return _SourceName; }
			set
			{ _SourceName = value; OnPropertyChanged("SourceName"); }

		}

		/// <summary>
		/// Writes the element when it is required or differs from its default. The required flag is
		/// true for SourceName, so an empty name still yields an empty SourceName element.
		/// </summary>
		private void AddSourceNameToDom(XmlDocument doc, XmlElement parent, string name)
		{
			if (_SourceName_Required || (_SourceName != _SourceName_Default))
			{
				XmlElement node = doc.CreateElement(name);
				node.InnerText = _SourceName;
				parent.AppendChild(node);
			}
		}

		private void CreateSourceName(XmlNode node)
		{
			SourceName = node.InnerText;
		}

		private string _CoordinateSpace_Default = "GEOGCS[\"LL84\",DATUM[\"WGS_1984\",SPHEROID[\"WGS 84\",6378137,298.25722293287],TOWGS84[0,0,0,0,0,0,0]],PRIMEM[\"Greenwich\",0],UNIT[\"Degrees\",0.01745329252]]";
		private string _CoordinateSpace = "GEOGCS[\"LL84\",DATUM[\"WGS_1984\",SPHEROID[\"WGS 84\",6378137,298.25722293287],TOWGS84[0,0,0,0,0,0,0]],PRIMEM[\"Greenwich\",0],UNIT[\"Degrees\",0.01745329252]]";
		private bool _CoordinateSpace_Required = false;

		public string CoordinateSpace
		{
			get { return _CoordinateSpace; }
			set
			{ _CoordinateSpace = value; OnPropertyChanged("CoordinateSpace"); }

		}

		/// <summary>
		/// CoordinateSpace is not required, so it is left out whenever it equals the default
		/// string. Reading that output back leaves the default in place, so the value survives the
		/// round trip.
		/// </summary>
		private void AddCoordinateSpaceToDom(XmlDocument doc, XmlElement parent, string name)
		{
			if (_CoordinateSpace_Required || (_CoordinateSpace != _CoordinateSpace_Default))
			{
				XmlElement node = doc.CreateElement(name);
				node.InnerText = _CoordinateSpace;
				parent.AppendChild(node);
			}
		}

		private void CreateCoordinateSpace(XmlNode node)
		{
			CoordinateSpace = node.InnerText;
		}

		private SheetCollection _Sheets;

		public SheetCollection Sheets
		{
			get { return _Sheets; }
			set
			{
				// Unhooking the old collection first stops its later changes from still raising
				// ModelChanged on this object.
				if (_Sheets != null) _Sheets.CollectionChanged -= new NotifyCollectionChangedEventHandler(OnCollectionChanged);
				_Sheets = value;
				// Bindings to Sheets are notified of the new collection.
				OnPropertyChanged("Sheets");
				if (_Sheets != null) _Sheets.CollectionChanged += new NotifyCollectionChangedEventHandler(OnCollectionChanged);
			}
		}

		/// <summary>
		/// Each sheet gets its own Sheet element, which is appended to the parent before the sheet
		/// fills it.
		/// </summary>
		private void AddSheetsToDom(XmlDocument doc, XmlElement parent, string name)
		{
			foreach (Sheet obj in _Sheets)
			{
				XmlElement node = doc.CreateElement(name);
				parent.AppendChild(node);
				obj.AddToDom(doc, node);
			}
		}

		private void CreateSheet(XmlNode node)
		{
			_Sheets.Add(new Sheet(node));
		}
	}
}
