/*
 * Holds a rectangle's four bounds as doubles and reads and writes them as MinX, MinY, MaxX and
 * MaxY child elements. Every bound is required, so all four elements are written even when a bound
 * is 0. Numbers are formatted and parsed with the invariant culture, so 1.5 is written as "1.5" on
 * any machine locale and is read back the same way.
 */
using System.Globalization;
using System.Xml;

namespace Autodesk.Gis.ObjectModels.DrawingSource
{
	public class Extent : DrawingSourceObject
	{
		public Extent() : base()
		{
		}

		/// <summary>
		/// Children may come in any order. A missing bound stays at 0, and an unknown element is
		/// ignored.
		/// </summary>
		public Extent(XmlNode node) : base(node)
		{
			for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
			{
				switch (child.Name)
				{
					case "MinX" : CreateMinX(child);
					break;
					case "MinY" : CreateMinY(child);
					break;
					case "MaxX" : CreateMaxX(child);
					break;
					case "MaxY" : CreateMaxY(child);
					break;
					default: break;
				}
			}
		}

		public override void AddToDom(XmlDocument doc, XmlElement node)
		{
			AddMinXToDom(doc, node, "MinX");
			AddMinYToDom(doc, node, "MinY");
			AddMaxXToDom(doc, node, "MaxX");
			AddMaxYToDom(doc, node, "MaxY");
		}

		/// <summary>
		/// All four bounds are always written, so the copy has the same values. Subscribers are not
		/// copied.
		/// </summary>
		public override DrawingSourceObject Clone()
		{
			XmlDocument doc = new XmlDocument();
			XmlElement node = doc.CreateElement("Extent");
			doc.AppendChild(node);
			this.AddToDom(doc, node);
			return new Extent(node);
		}

		private double _MinX_Default = 0.0d;
		private double _MinX = 0.0d;
		private double _MinY_Default = 0.0d;
		private double _MinY = 0.0d;
		private double _MaxX_Default = 0.0d;
		private double _MaxX = 0.0d;
		private double _MaxY_Default = 0.0d;
		private double _MaxY = 0.0d;

		/// <summary>
		/// With these flags true, the default comparisons in the Add methods never decide the
		/// outcome, and each bound is always written.
		/// </summary>
		private bool _MinX_Required = true;
		private bool _MinY_Required = true;
		private bool _MaxX_Required = true;
		private bool _MaxY_Required = true;

		public double MinX
		{
			get { return _MinX; }
			set
			{ _MinX = value; OnPropertyChanged("MinX"); }

		}

		/// <summary>
		/// For example, a MinX of -122.5 is written as the text -122.5.
		/// </summary>
		private void AddMinXToDom(XmlDocument doc, XmlElement parent, string name)
		{
			if (_MinX_Required || (_MinX != _MinX_Default))
			{
				XmlElement node = doc.CreateElement(name);
				node.InnerText = _MinX.ToString(NumberFormatInfo.InvariantInfo);
				parent.AppendChild(node);
			}
		}

		private void CreateMinX(XmlNode node)
		{
			// Throws FormatException if the text is not a number, for example when the MinX
			// element is empty.
			MinX = double.Parse(node.InnerText, NumberFormatInfo.InvariantInfo);
		}

		public double MinY
		{
			get { return _MinY; }
			set
			{ _MinY = value; OnPropertyChanged("MinY"); }

		}

		private void AddMinYToDom(XmlDocument doc, XmlElement parent, string name)
		{
			if (_MinY_Required || (_MinY != _MinY_Default))
			{
				XmlElement node = doc.CreateElement(name);
				node.InnerText = _MinY.ToString(NumberFormatInfo.InvariantInfo);
				parent.AppendChild(node);
			}
		}

		private void CreateMinY(XmlNode node)
		{
			MinY = double.Parse(node.InnerText, NumberFormatInfo.InvariantInfo);
		}

		public double MaxX
		{
			get { return _MaxX; }
			set
			{ _MaxX = value; OnPropertyChanged("MaxX"); }

		}

		private void AddMaxXToDom(XmlDocument doc, XmlElement parent, string name)
		{
			if (_MaxX_Required || (_MaxX != _MaxX_Default))
			{
				XmlElement node = doc.CreateElement(name);
				node.InnerText = _MaxX.ToString(NumberFormatInfo.InvariantInfo);
				parent.AppendChild(node);
			}
		}

		private void CreateMaxX(XmlNode node)
		{
			MaxX = double.Parse(node.InnerText, NumberFormatInfo.InvariantInfo);
		}

		public double MaxY
		{
			get { return _MaxY; }
			set
			{ _MaxY = value; OnPropertyChanged("MaxY"); }

		}

		private void AddMaxYToDom(XmlDocument doc, XmlElement parent, string name)
		{
			if (_MaxY_Required || (_MaxY != _MaxY_Default))
			{
				XmlElement node = doc.CreateElement(name);
				node.InnerText = _MaxY.ToString(NumberFormatInfo.InvariantInfo);
				parent.AppendChild(node);
			}
		}

		private void CreateMaxY(XmlNode node)
		{
			MaxY = double.Parse(node.InnerText, NumberFormatInfo.InvariantInfo);
		}
	}
}
