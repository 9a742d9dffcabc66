/*
 * Scale range bounded by MinScale and MaxScale, read from and written to XML. The constructor
 * picks out those two children and ignores the rest, which lets subclasses parse the same node for
 * their own elements. Each bound is written only when it differs from its default, 0.0 for the
 * minimum and 1E+12 for the maximum, using invariant-culture number text.
 */
using System;
using System.Xml;
using System.Globalization;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class ScaleRange : LayerDefinitionObject
    {
        public ScaleRange() { }

        public ScaleRange(XmlNode node) : base(node) 
        {
            for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch(child.Name)
                {
                    case "MinScale":
                        CreateMinScale(child);
                        break;
                    case "MaxScale":
                        CreateMaxScale(child);
                        break;
                }
            }
        }

        /// <summary>
        /// Subclasses call this first, so MinScale and MaxScale come before any elements they add.
        /// </summary>
        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            AddMinScaleToDom(doc, node, "MinScale");
            AddMaxScaleToDom(doc, node, "MaxScale");
        }

        public override LayerDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement node = doc.CreateElement("ScaleRange", "");
            doc.AppendChild(node);
            this.AddToDom(doc, node);
            return new ScaleRange(node);
        }

        private double _MinScale_Default = 0.0;

        private double _MinScale = 0.0;
        public double MinScale
        {
            get { return _MinScale; }
            set { _MinScale = value; OnPropertyChanged("MinScale"); }
        }

        private void AddMinScaleToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_MinScale_Required ||
                _MinScale != _MinScale_Default)
            {
                XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _MinScale.ToString(CultureInfo.InvariantCulture.NumberFormat);
                parent.AppendChild(node);
            }
        }

        /// <summary>
        /// Parsing uses the invariant culture, so "1500.5" reads as 1500.5 everywhere; text that is
        /// not a number throws FormatException.
        /// </summary>
        private void CreateMinScale(XmlNode node)
        {
            this.MinScale = Double.Parse(node.InnerText, CultureInfo.InvariantCulture.NumberFormat);
        }
        private bool _MinScale_Required = false;
        /// <summary>
        /// Default maximum: a range left at 1E+12 writes no MaxScale element, and parsing an
        /// element without one restores 1E+12.
        /// </summary>
        private double _MaxScale_Default = 1E+12;

        private double _MaxScale = 1E+12;
        public double MaxScale
        {
            get { return _MaxScale; }
            set { _MaxScale = value; OnPropertyChanged("MaxScale"); }
        }

        /// <summary>
        /// Example: a MaxScale of 50000 is written as "50000". A value of exactly 1E+12 is skipped
        /// unless the required flag is set, and here that flag is false.
        /// </summary>
        private void AddMaxScaleToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_MaxScale_Required ||
                _MaxScale != _MaxScale_Default)
            {
                XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _MaxScale.ToString(CultureInfo.InvariantCulture.NumberFormat);
                parent.AppendChild(node);
            }
        }

        private void CreateMaxScale(XmlNode node)
        {
            this.MaxScale = Double.Parse(node.InnerText, CultureInfo.InvariantCulture.NumberFormat);
        }
        private bool _MaxScale_Required = false;
    }
}
