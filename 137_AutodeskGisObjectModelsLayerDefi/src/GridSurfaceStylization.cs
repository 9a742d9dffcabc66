using Autodesk.Gis.ObjectModels.LayerDefinition;
using System.Xml;
using System.Globalization;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    /// <summary>
    /// Represents a grid surface style layer.
    /// </summary>
    public class GridSurfaceStylization : LayerDefinitionObject
    {

        public GridSurfaceStylization()
        {

        }

        /// <summary>
        /// Child elements are matched by name only, so unknown elements are skipped silently and a
        /// repeated element overwrites the earlier value (last one wins).
        /// </summary>
        public GridSurfaceStylization(XmlNode node) : base(node)
        {
            // load child nodes
            for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch (child.Name)
                {
                    case "Band":
                        CreateBand(child);
                        break;
                    case "ZeroValue":
                        CreateZeroValue(child);
                        break;
                    case "ScaleFactor":
                        CreateScaleFactor(child);
                        break;
                    case "DefaultColor":
                        CreateDefaultColor(child);
                        break;
                    case "ExtendedData1":
                        CreateExtendedData1(child);
                        break;
                }
            }
        }

        /// <summary>
        /// Write order follows the element order the loader reads, so an object written here loads
        /// back with the same values.
        /// </summary>
        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            // Band and DefaultColor are required, so they are written even when empty; the other
            // members are written only when they differ from their defaults.
            AddBandToDom(doc, node, "Band");
            AddZeroValueToDom(doc, node, "ZeroValue");
            AddScaleFactorToDom(doc, node, "ScaleFactor");
            AddDefaultColorToDom(doc, node, "DefaultColor");
            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        /// <summary>
        /// Makes a copy of this object.
        /// </summary>
        /// <returns>The copied object.</returns>
        public override LayerDefinitionObject Clone()
        {
            // The copy is made by writing to a scratch XML document and reading it back, so
            // anything AddToDom leaves out is also missing from the clone.
            XmlDocument tempDoc = new XmlDocument();
            XmlElement tempNode = tempDoc.CreateElement("GridSurfaceStylization", "");
            tempDoc.AppendChild(tempNode);
            this.AddToDom(tempDoc, tempNode);
            return new GridSurfaceStylization(tempNode);
        }

        #region Band - Required (property)

        // indicates whether this optional member is required
        private bool _Band_Required = true;
        // the default value (or null if there is none defined in the schema)
        private string _Band_Default = "";
        // the actual value
        private string _Band = "";

        /// <summary>
        /// Gets or sets an instance of an Band.
        /// </summary>
        public string Band
        {
            get { return _Band; }
            set
            {
                _Band = value;
                OnPropertyChanged("Band");
            }
        }

        // outputs the XML for this member
        private void AddBandToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // add element only if there is a non-default or required value
            if (_Band_Required || _Band != _Band_Default)
            {
                XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _Band;
                parent.AppendChild(node);
            }
        }

        // creates a new instance from the specified node
        private void CreateBand(XmlNode node)
        {
            this.Band = node.InnerText;
        }

        #endregion

        #region ZeroValue - Required (property)

        // indicates whether this optional member is required
        private bool _ZeroValue_Required = false;
        // the default value (or null if there is none defined in the schema)
        private double _ZeroValue_Default = 0;
        // the actual value
        private double _ZeroValue = 0;

        /// <summary>
        /// Gets or sets an instance of an ZeroValue.
        /// </summary>
        public double ZeroValue
        {
            get { return _ZeroValue; }
            set
            {
                _ZeroValue = value;
                OnPropertyChanged("ZeroValue");
            }
        }

        // outputs the XML for this member
        private void AddZeroValueToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // add element only if there is a non-default or required value
            if (_ZeroValue_Required || _ZeroValue != _ZeroValue_Default)
            {
                XmlElement node = doc.CreateElement(name, "");
                // Invariant formatting keeps the decimal point a '.', whatever the current
                // culture; the parse side uses the same format so the value round-trips.
                node.InnerText = _ZeroValue.ToString(NumberFormatInfo.InvariantInfo);
                parent.AppendChild(node);
            }
        }

        // creates a new instance from the specified node
        private void CreateZeroValue(XmlNode node)
        {
            // Throws FormatException on empty or non-numeric text, which aborts loading of the
            // whole object.
            this.ZeroValue = double.Parse(node.InnerText,
                               NumberFormatInfo.InvariantInfo);
        }

        #endregion

        #region ScaleFactor - Required (property)

        // indicates whether this optional member is required
        private bool _ScaleFactor_Required = false;
        // the default value (or null if there is none defined in the schema)
        private double _ScaleFactor_Default = 1;
        // the actual value
        private double _ScaleFactor = 1;

        /// <summary>
        /// Gets or sets an instance of an ScaleFactor.
        /// </summary>
        public double ScaleFactor
        {
            get { return _ScaleFactor; }
            set
            {
                _ScaleFactor = value;
                OnPropertyChanged("ScaleFactor");
            }
        }

        // outputs the XML for this member
        private void AddScaleFactorToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // add element only if there is a non-default or required value
            if (_ScaleFactor_Required || _ScaleFactor != _ScaleFactor_Default)
            {
                XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _ScaleFactor.ToString(NumberFormatInfo.InvariantInfo);
                parent.AppendChild(node);
            }
        }

        // creates a new instance from the specified node
        private void CreateScaleFactor(XmlNode node)
        {
            this.ScaleFactor = double.Parse(node.InnerText,
                               NumberFormatInfo.InvariantInfo);
        }

        #endregion

        #region DefaultColor - Required (property)

        // indicates whether this optional member is required
        private bool _DefaultColor_Required = true;
        // the default value (or null if there is none defined in the schema)
        private string _DefaultColor_Default = "";
        // the actual value
        private string _DefaultColor = "";

        /// <summary>
        /// Gets or sets an instance of an DefaultColor.
        /// </summary>
        public string DefaultColor
        {
            get { return _DefaultColor; }
            set
            {
                _DefaultColor = value;
                OnPropertyChanged("DefaultColor");
            }
        }

        // outputs the XML for this member
        private void AddDefaultColorToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // add element only if there is a non-default or required value
            if (_DefaultColor_Required || _DefaultColor != _DefaultColor_Default)
            {
                XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _DefaultColor;
                parent.AppendChild(node);
            }
        }

        // creates a new instance from the specified node
        private void CreateDefaultColor(XmlNode node)
        {
            this.DefaultColor = node.InnerText;
        }

        #endregion

        #region ExtendedData1 - Required (property)

        // indicates whether this optional member is required
        private bool _ExtendedData1_Required = false;
        // the actual value
        private string _ExtendedData1 = "";

        /// <summary>
        /// Gets or sets an instance of an ExtendedData1.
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

        // outputs the XML for this member
        private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // add element only if there is a non-default or required value
            if (_ExtendedData1_Required || _ExtendedData1 != "")
            {
                XmlElement node = doc.CreateElement(name, "");
                // Stored as raw XML markup, not text: setting InnerXml parses the string, so a
                // value that is not well-formed XML throws here.
                node.InnerXml = _ExtendedData1;
                parent.AppendChild(node);
            }
        }

        // creates a new instance from the specified node
        private void CreateExtendedData1(XmlNode node)
        {
            // InnerXml keeps the child markup as it is, so unknown extension content round-trips
            // unchanged.
            this.ExtendedData1 = node.InnerXml;
        }

        #endregion

    }
}
