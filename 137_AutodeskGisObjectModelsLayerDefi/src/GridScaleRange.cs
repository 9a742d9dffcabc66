/*
 * Describes one scale band of a grid layer: the MinScale to MaxScale span, optional surface and
 * colour styles, a rebuild factor and raw extended data. Numbers are read and written with the
 * invariant culture, so the decimal point is always '.'. AddToDom writes an optional number only
 * when it differs from its default, and it always writes RebuildFactor. Style children forward
 * their ModelChanged events through OnChildModelChanged, and Clone copies by XML round trip.
 */
using System.Xml;
using System.Globalization;
using System.Windows;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class GridScaleRange : LayerDefinitionObject
    {
        #region Constructors
        
        public GridScaleRange()
        {
        }

        public GridScaleRange(XmlNode node)
            : base(node)
        {
            // Unrecognised child names are ignored; a repeated element overwrites the earlier
            // value.
            for (XmlNode ChildCurrent = node.FirstChild; ChildCurrent != null; ChildCurrent = ChildCurrent.NextSibling)
            {
                switch (ChildCurrent.Name)
                {
                    case "MinScale":
                        CreateMinScale(ChildCurrent);
                        break;
                    case "MaxScale":
                        CreateMaxScale(ChildCurrent);
                        break;
                    case "SurfaceStyle":
                        CreateSurfaceStyle(ChildCurrent);
                        break;
                    case "ColorStyle":
                        CreateColorStyle(ChildCurrent);
                        break;
                    case "RebuildFactor":
                        CreateRebuildFactor(ChildCurrent);
                        break;
                    case "ExtendedData1":
                        CreateExtendedData1(ChildCurrent);
                        break;
                }
            }
        }
        #endregion

        #region ModelEntity Interface


        /// <summary>
        /// base.AddToDom is not called, so the output holds only these six members in this fixed
        /// order.
        /// </summary>
        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            AddMinScaleToDom(doc, node, "MinScale");
            AddMaxScaleToDom(doc, node, "MaxScale");
            AddSurfaceStyleToDom(doc, node, "SurfaceStyle");
            AddColorStyleToDom(doc, node, "ColorStyle");
            AddRebuildFactorToDom(doc, node, "RebuildFactor");
            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        public override LayerDefinitionObject Clone()
        {
            // The copy's style objects are new instances built from the serialized XML.
            XmlDocument d = new XmlDocument();
            XmlElement node = d.CreateElement("GridScaleRange", "");
            d.AppendChild(node);

            this.AddToDom(d, node);

            return new GridScaleRange(node);
        }
        #endregion

        #region Properties

        /// <summary>
        /// Default against which MinScale is compared when writing; it matches the field's initial
        /// value.
        /// </summary>
        private double _MinScale_Default = 0.0;
        private double _MinScale = 0.0;
        public double MinScale
        {
            get { return _MinScale; }
            set
            {
                _MinScale = value;
                OnPropertyChanged("MinScale");
            }
        }
        private bool _MinScale_Required = false;
        private void AddMinScaleToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // MinScale 0 writes nothing, while 500 writes <MinScale>500</MinScale>.
            if (_MinScale_Required || (_MinScale != _MinScale_Default))
            {
                XmlElement e = doc.CreateElement(name, "");
                e.InnerText = _MinScale.ToString(NumberFormatInfo.InvariantInfo);
                parent.AppendChild(e);
            }
        }
        private void CreateMinScale(XmlNode node)
        {
            // Invariant parsing reads "2500.5" the same under any system culture; text that is not
            // a number throws FormatException.
            this.MinScale = double.Parse(node.InnerText, NumberFormatInfo.InvariantInfo);
        }

        /// <summary>
        /// Default upper bound of 1.0e12; the field starts at the same value, so an untouched range
        /// omits MaxScale.
        /// </summary>
        private double _MaxScale_Default = 1.0e12;
        private double _MaxScale = 1.0e12;
        public double MaxScale
        {
            get { return _MaxScale; }
            set
            {
                _MaxScale = value;
                OnPropertyChanged("MaxScale");
            }
        }
        private bool _MaxScale_Required = false;
        private void AddMaxScaleToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Written only when changed: MaxScale 1.0e12 is omitted, while 10000 writes "10000".
            if (_MaxScale_Required || (_MaxScale != _MaxScale_Default))
            {
                XmlElement e = doc.CreateElement(name, "");
                e.InnerText = _MaxScale.ToString(NumberFormatInfo.InvariantInfo);
                parent.AppendChild(e);
            }
        }
        private void CreateMaxScale(XmlNode node)
        {
            this.MaxScale = double.Parse(node.InnerText, NumberFormatInfo.InvariantInfo);
        }

        private GridSurfaceStylization _SurfaceStyle;
        public GridSurfaceStylization SurfaceStyle
        {
            get { return _SurfaceStyle; }
            set
            {
                // Unhooks the old surface style before storing the new one, so only the current
                // style forwards ModelChanged.
                if (_SurfaceStyle != null)
                {
                    _SurfaceStyle.ModelChanged -= OnChildModelChanged;
                }

                _SurfaceStyle = value;
                OnPropertyChanged("SurfaceStyle");

                if (_SurfaceStyle != null)
                {
                    _SurfaceStyle.ModelChanged += OnChildModelChanged;
                }
            }
        }
        private void AddSurfaceStyleToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // A null surface style writes no element.
            if (_SurfaceStyle != null)
            {
                XmlElement e = doc.CreateElement(name, "");
                parent.AppendChild(e);
                _SurfaceStyle.AddToDom(doc, e);
            }
        }
        private void CreateSurfaceStyle(XmlNode node)
        {
            this.SurfaceStyle = new GridSurfaceStylization(node);
        }

        private GridColorStylization _ColorStyle;
        public GridColorStylization ColorStyle
        {
            get { return _ColorStyle; }
            set
            {
                // Same hand-over for the colour style: detach the old, attach the new.
                if (_ColorStyle != null)
                {
                    _ColorStyle.ModelChanged -= OnChildModelChanged;
                }

                _ColorStyle = value;
                OnPropertyChanged("ColorStyle");

                if (_ColorStyle != null)
                {
                    _ColorStyle.ModelChanged += OnChildModelChanged;
                }
            }
        }
        private void AddColorStyleToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // A null colour style writes no element.
            if (_ColorStyle != null)
            {
                XmlElement e = doc.CreateElement(name, "");
                parent.AppendChild(e);
                _ColorStyle.AddToDom(doc, e);
            }
        }
        private void CreateColorStyle(XmlNode node)
        {
            this.ColorStyle = new GridColorStylization(node);
        }


        /// <summary>
        /// Default rebuild factor; the field starts at the same value.
        /// </summary>
        private double _RebuildFactor_Default = 1.0;
        private double _RebuildFactor = 1.0;
        public double RebuildFactor
        {
            get { return _RebuildFactor; }
            set
            {
                _RebuildFactor = value;
                OnPropertyChanged("RebuildFactor");
            }
        }
        private bool _RebuildFactor_Required = true;
        private void AddRebuildFactorToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Required, so it is always written; the default 1.0 comes out as "1".
            if (_RebuildFactor_Required || (_RebuildFactor != _RebuildFactor_Default))
            {
                XmlElement e = doc.CreateElement(name, "");
                e.InnerText = _RebuildFactor.ToString(NumberFormatInfo.InvariantInfo);
                parent.AppendChild(e);
            }
        }
        private void CreateRebuildFactor(XmlNode node)
        {
            // Parsed with the invariant culture, like the scale bounds.
            this.RebuildFactor = double.Parse(node.InnerText, NumberFormatInfo.InvariantInfo);
        }

        private string _ExtendedData1 = "";
        public string ExtendedData1
        {
            get { return _ExtendedData1; }
            set
            {
                _ExtendedData1 = value;
                OnPropertyChanged("ExtendedData1");
            }
        }
        private bool _ExtendedData1_Required = false;
        private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Empty extended data writes nothing; otherwise the string is set as InnerXml and must
            // be well-formed.
            if (_ExtendedData1_Required || _ExtendedData1 != "")
            {
                XmlElement e = doc.CreateElement(name, "");
                e.InnerXml = _ExtendedData1;
                parent.AppendChild(e);
            }
        }
        private void CreateExtendedData1(XmlNode node)
        {
            ExtendedData1 = node.InnerXml;
        }
        #endregion
    }
}
