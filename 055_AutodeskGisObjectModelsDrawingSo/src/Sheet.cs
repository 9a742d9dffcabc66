/*
 * A sheet with a name and one Extent, read from and written to Name and Extent child elements. It
 * relays its Extent's ModelChanged as its own. As a result, an edit to a bound reaches listeners
 * on the sheet and, through the collection, listeners on the DrawingSource.
 */
using System;
using System.Xml;

namespace Autodesk.Gis.ObjectModels.DrawingSource
{
	public class Sheet : DrawingSourceObject
	{
		public Sheet() : base()
		{
		}

		public Sheet(XmlNode node) : base(node)
		{
			for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
			{
				switch (child.Name)
				{
					case "Name" : CreateName(child);
					break;
					case "Extent" : CreateExtent(child);
					break;
					default: break;
				}
			}
		}

		/// <summary>
		/// Every sheet starts with an Extent whose bounds are all zero. An Extent element is
		/// therefore written even if the XML that was read had none.
		/// </summary>
		protected override void InitializeComplexMembers()
		{
			base.InitializeComplexMembers();
			this.Extent = new Extent();
		}

		public override void AddToDom(XmlDocument doc, XmlElement node)
		{
			AddNameToDom(doc, node, "Name");
			AddExtentToDom(doc, node, "Extent");
		}

		public override DrawingSourceObject Clone()
		{
			XmlDocument doc = new XmlDocument();
			XmlElement node = doc.CreateElement("Sheet");
			doc.AppendChild(node);
			this.AddToDom(doc, node);
			return new Sheet(node);
		}

		private string _Name_Default = "";
		private string _Name = "";
		private bool _Name_Required = true;

		public string Name
		{
			get { return _Name; }
			set
			{ _Name = value; OnPropertyChanged("Name"); }

		}

		private void AddNameToDom(XmlDocument doc, XmlElement parent, string name)
		{
			if (_Name_Required || (_Name != _Name_Default))
			{
				XmlElement node = doc.CreateElement(name);
				node.InnerText = _Name;
				parent.AppendChild(node);
			}
		}

		private void CreateName(XmlNode node)
		{
			Name = node.InnerText;
		}

		private Extent _Extent;

		public Extent Extent
		{
			get { return _Extent; }
			set
			{
				// Moving the subscription from the old Extent to the new one means only the
				// current Extent relays its changes.
				if (_Extent != null) _Extent.ModelChanged -= new EventHandler(OnChildModelChanged);
				_Extent = value;
				OnPropertyChanged("Extent");
				if (_Extent != null) _Extent.ModelChanged += new EventHandler(OnChildModelChanged);
			}
		}

		/// <summary>
		/// The Extent element is skipped only if Extent has been set to null.
		/// </summary>
		private void AddExtentToDom(XmlDocument doc, XmlElement parent, string name)
		{
			if (_Extent != null)
			{
				XmlElement node = doc.CreateElement(name);
				parent.AppendChild(node);
				_Extent.AddToDom(doc, node);
			}
		}

		private void CreateExtent(XmlNode node)
		{
			this.Extent = new Extent(node);
		}
	}
}
