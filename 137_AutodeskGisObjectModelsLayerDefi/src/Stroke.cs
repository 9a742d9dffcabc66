/*
 * Stroke holds a line's style, thickness, colour, unit, size context and extra XML as properties
 * whose setters call OnPropertyChanged. The XML constructor reads child elements by name into
 * those properties. AddToDom writes them back in a fixed order. Clone round-trips the object
 * through a new document. Each property pairs a field with a default value and a Required flag,
 * and an element is emitted when the flag is set or the value differs from the default.
 */
using System;
using System.Collections.ObjectModel;
using System.Xml;
using System.Windows;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
	#region Stroke
	public class Stroke : LayerDefinitionObject
	{
		#region Constructors ////////////////////////////////////////////////////////////////////////
		/// <summary>
		/// Every field keeps its initializer value, for example LineStyle "Solid" and Unit
		/// Centimeters.
		/// </summary>
		public Stroke() { }

		/// <summary>
		/// Only direct children are visited, and unrecognised element names are skipped. Properties
		/// with no matching element keep their defaults. A repeated element overwrites the value
		/// read earlier, and each assignment goes through the setter, so change notifications fire
		/// while parsing.
		/// </summary>
		public Stroke(XmlNode node) : base(node)
		{
			for (XmlNode c = node.FirstChild; c != null; c = c.NextSibling) {
				switch(c.Name) {
				case "LineStyle": CreateLineStyle(c); break;
				case "Thickness": CreateThickness(c); break;
				case "Color": CreateColor(c); break;
				case "Unit": CreateUnit(c); break;
				case "SizeContext": CreateSizeContext(c); break;
				case "ExtendedData1": CreateExtendedData1(c); break;
				}
			}
		}
		#endregion

		#region XmlSerialization ////////////////////////////////////////////////////////////////////
		/// <summary>
		/// The first five Required flags are true, so those elements are always written.
		/// ExtendedData1 is written only when it is non-empty.
		/// </summary>
		public override void AddToDom(XmlDocument doc, XmlElement node)
		{
			AddLineStyleToDom(doc, node, "LineStyle");
			AddThicknessToDom(doc, node, "Thickness");
			AddColorToDom(doc, node, "Color");
			AddUnitToDom(doc, node, "Unit");
			AddSizeContextToDom(doc, node, "SizeContext");
			AddExtendedData1ToDom(doc, node, "ExtendedData1");
		}

		/// <summary>
		/// The copy is made by serialising and re-parsing, so it carries only what AddToDom writes
		/// and the Stroke constructor reads back.
		/// </summary>
		public override LayerDefinitionObject Clone()
		{
			XmlDocument doc = new XmlDocument();
			XmlElement node = doc.CreateElement("Stroke", "");
			doc.AppendChild(node);
			AddToDom(doc, node);
			return new Stroke(node);
		}
		#endregion

		#region Properties //////////////////////////////////////////////////////////////////////////
		private string _LineStyle_Default = "Solid";
		private string _LineStyle = "Solid";
		private bool _LineStyle_Required = true;
		public string LineStyle
		{
			get { return _LineStyle; }
			set {
				_LineStyle = value;
				OnPropertyChanged("LineStyle");
			}
		}
		
		private void AddLineStyleToDom(XmlDocument doc, XmlElement parent, string name)
		{
			// With the Required flag true, this condition holds whatever the value is. The default
			// comparison decides only when the flag is false.
			if ( _LineStyle_Required == true || _LineStyle != _LineStyle_Default ) {
				XmlElement node = doc.CreateElement(name, "");
				node.InnerText = _LineStyle.ToString();
				parent.AppendChild(node);
			}
		}
		
		private void CreateLineStyle(XmlNode node)
		{
			this.LineStyle = node.InnerText;
		}

		/// <summary>
		/// Thickness is kept as free text and is not checked as a number when it is set or read.
		/// </summary>
		private string _Thickness_Default = "0.0";
		private string _Thickness = "0.0";
		private bool _Thickness_Required = true;
		public string Thickness
		{
			get { return _Thickness; }
			set {
				_Thickness = value;
				OnPropertyChanged("Thickness");
			}
		}
		
		private void AddThicknessToDom(XmlDocument doc, XmlElement parent, string name)
		{
			if ( _Thickness_Required == true || _Thickness != _Thickness_Default ) {
				XmlElement node = doc.CreateElement(name, "");
				node.InnerText = _Thickness.ToString();
				parent.AppendChild(node);
			}
		}
		
		private void CreateThickness(XmlNode node)
		{
			this.Thickness = node.InnerText;
		}

		/// <summary>
		/// Colour is kept as unparsed text; the default is the eight-character string shown.
		/// </summary>
		private string _Color_Default = "ff000000";
		private string _Color = "ff000000";
		private bool _Color_Required = true;
		public string Color
		{
			get { return _Color; }
			set {
				_Color = value;
				OnPropertyChanged("Color");
			}
		}
		
		private void AddColorToDom(XmlDocument doc, XmlElement parent, string name)
		{
			if ( _Color_Required == true || _Color != _Color_Default ) {
				XmlElement node = doc.CreateElement(name, "");
				node.InnerText = _Color.ToString();
				parent.AppendChild(node);
			}
		}
		
		private void CreateColor(XmlNode node)
		{
			this.Color = node.InnerText;
		}

		private LengthUnit _Unit_Default = LengthUnit.Centimeters;
		private LengthUnit _Unit = LengthUnit.Centimeters;
		private bool _Unit_Required = true;
		public LengthUnit Unit
		{
			get { return _Unit; }
			set {
				_Unit = value;
				OnPropertyChanged("Unit");
			}
		}
		
		private void AddUnitToDom(XmlDocument doc, XmlElement parent, string name)
		{
			if ( _Unit_Required == true || _Unit != _Unit_Default ) {
				XmlElement node = doc.CreateElement(name, "");
				node.InnerText = _Unit.ToString();
				parent.AppendChild(node);
			}
		}
		
		private void CreateUnit(XmlNode node)
		{
			// This Enum.Parse overload is case-sensitive. An unknown name throws ArgumentException
			// out of the constructor. A numeric string is also accepted, so "2" gives Meters.
			this.Unit = (LengthUnit)Enum.Parse(_Unit.GetType(), node.InnerText);
		}

		private SizeContext _SizeContext_Default = SizeContext.DeviceUnits;
		private SizeContext _SizeContext = SizeContext.DeviceUnits;
		private bool _SizeContext_Required = true;
		public SizeContext SizeContext
		{
			get { return _SizeContext; }
			set {
				_SizeContext = value;
				OnPropertyChanged("SizeContext");
			}
		}
		
		private void AddSizeContextToDom(XmlDocument doc, XmlElement parent, string name)
		{
			if ( _SizeContext_Required == true || _SizeContext != _SizeContext_Default ) {
				XmlElement node = doc.CreateElement(name, "");
				node.InnerText = _SizeContext.ToString();
				parent.AppendChild(node);
			}
		}
		
		private void CreateSizeContext(XmlNode node)
		{
			// Parsing follows the same rules as Unit. For example, "None" maps to
			// SizeContext.None, and "MappingUnits" maps to the first member.
			this.SizeContext = (SizeContext)Enum.Parse(_SizeContext.GetType(), node.InnerText);
		}

		/// <summary>
		/// There is no separate default field here. An empty string stands for the default, and
		/// then the element is omitted.
		/// </summary>
		private bool _ExtendedData1_Required = false;
		private string _ExtendedData1 = "";
		public string ExtendedData1
		{
			get { return _ExtendedData1; }
			set {
				_ExtendedData1 = value;
				OnPropertyChanged("ExtendedData1");
			}
		}
		
		private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
		{
			if ( _ExtendedData1_Required == true || _ExtendedData1 != "" ) {
				XmlElement node = doc.CreateElement(name, "");
				// Assigning InnerXml parses the value as markup, so it must be a well-formed
				// fragment or XmlException is thrown.
				node.InnerXml = _ExtendedData1;
				parent.AppendChild(node);
			}
		}
		
		private void CreateExtendedData1(XmlNode node)
		{
			// InnerXml keeps the child markup as well as the text, so nested elements survive a
			// read–write round trip.
			this.ExtendedData1 = node.InnerXml;
		}
		#endregion

	}
	#endregion

	#region StrokeCollection
	/// <summary>
	/// An observable list of strokes that adds no behaviour of its own.
	/// </summary>
	public class StrokeCollection : ObservableCollection<Stroke> {
		public StrokeCollection() {}
	}
	#endregion

}
