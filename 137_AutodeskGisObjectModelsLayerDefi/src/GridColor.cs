/*
 * Holds one grid color setting that is read from and written back to XML: an explicit color
 * string, a band name string, a nested GridColorBands object and a free-form ExtendedData1
 * fragment. The XML constructor walks the element's direct children and hands each recognized name
 * to a Create method, ignoring any other element. AddToDom writes them back in the fixed order
 * ExplicitColor, Band, Bands, ExtendedData1. String members are written only when they differ from
 * their empty default, since none is marked required, and Bands is written only when set. Clone
 * copies by serializing into a throwaway document and parsing that element again.
 */
using System;
using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class GridColor : LayerDefinitionObject
    {
        public GridColor() { }

        public GridColor(XmlNode node) : base(node) 
        {
            // Only direct children are visited. A repeated simple element overwrites the earlier
            // value, so the last one wins, and unknown names fall through the switch untouched.
            for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch(child.Name)
                {
                    case "ExplicitColor":
                        CreateExplicitColor(child);
                        break;
                    case "Band":
                        CreateBand(child);
                        break;
                    case "Bands":
                        CreateBands(child);
                        break;
                    case "ExtendedData1":
                        CreateExtendedData1(child);
                        break;
                }
            }
        }

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            AddExplicitColorToDom(doc, node, "ExplicitColor");
            AddBandToDom(doc, node, "Band");
            AddBandsToDom(doc, node, "Bands");
            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        public override LayerDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement node = doc.CreateElement("GridColor", "");
            doc.AppendChild(node);
            this.AddToDom(doc, node);
            return new GridColor(node);
        }

        private string _ExplicitColor_Default = "";

        private string _ExplicitColor = "";
        public string ExplicitColor
        {
            get { return _ExplicitColor; }
            set { _ExplicitColor = value; OnPropertyChanged("ExplicitColor"); }
        }

        /// <summary>
        /// Emitted only when required or changed from the default. With the flag false and the
        /// default "", an empty ExplicitColor produces no element at all, so a round trip leaves it
        /// empty.
        /// </summary>
        private void AddExplicitColorToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_ExplicitColor_Required ||
                _ExplicitColor != _ExplicitColor_Default)
            {
                XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _ExplicitColor;
                parent.AppendChild(node);
            }
        }

        private void CreateExplicitColor(XmlNode node)
        {
            this.ExplicitColor = node.InnerText;
        }
        private bool _ExplicitColor_Required = false;
        private string _Band_Default = "";

        private string _Band = "";
        public string Band
        {
            get { return _Band; }
            set { _Band = value; OnPropertyChanged("Band"); }
        }

        private void AddBandToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_Band_Required ||
                _Band != _Band_Default)
            {
                XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _Band;
                parent.AppendChild(node);
            }
        }

        private void CreateBand(XmlNode node)
        {
            this.Band = node.InnerText;
        }
        private bool _Band_Required = false;

        private GridColorBands _Bands;
        public GridColorBands Bands
        {
            get { return _Bands; }
            // Moves the ModelChanged subscription from the old child to the new one, so only the
            // current Bands forwards its changes to OnChildModelChanged; assigning null simply
            // detaches.
            set 
            {
                if (_Bands != null) 
                    _Bands.ModelChanged -= new EventHandler(OnChildModelChanged);
                _Bands = value; 
                OnPropertyChanged("Bands"); 
                if (_Bands != null) 
                    _Bands.ModelChanged += new EventHandler(OnChildModelChanged);
            }
        }

        /// <summary>
        /// A null Bands writes nothing. Otherwise the empty Bands element is appended first and the
        /// child then fills it with its own members.
        /// </summary>
        private void AddBandsToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_Bands != null)
            {
                XmlElement node = doc.CreateElement(name, "");
                parent.AppendChild(node);
                _Bands.AddToDom(doc, node);
            }
        }

        private void CreateBands(XmlNode node)
        {
            this.Bands = new GridColorBands(node);
        }
        private string _ExtendedData1_Default = "";

        private string _ExtendedData1 = "";
        public string ExtendedData1
        {
            get { return _ExtendedData1; }
            set { _ExtendedData1 = value; OnPropertyChanged("ExtendedData1"); }
        }

        /// <summary>
        /// ExtendedData1 is raw markup: InnerXml keeps child elements intact on read and write, so
        /// the string must be well-formed XML content or the assignment throws XmlException.
        /// </summary>
        private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_ExtendedData1_Required ||
                _ExtendedData1 != _ExtendedData1_Default)
            {
                XmlElement node = doc.CreateElement(name, "");
                node.InnerXml = _ExtendedData1;
                parent.AppendChild(node);
            }
        }

        private void CreateExtendedData1(XmlNode node)
        {
            this.ExtendedData1 = node.InnerXml;
        }
        private bool _ExtendedData1_Required = false;
    }
}
