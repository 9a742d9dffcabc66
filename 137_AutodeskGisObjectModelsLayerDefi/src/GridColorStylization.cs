/*
 * Raster color styling with optional hill shading, a transparency color string, brightness and
 * contrast factors, an ordered list of color rules and an ExtendedData1 markup fragment. The XML
 * constructor first lets FeatureTypeStyle take the node, then scans the direct children and routes
 * known names to Create methods. Each ColorRule element is appended to ColorRules, while any other
 * repeated element replaces the previous value. AddToDom mirrors this: it makes the base call
 * first and then writes the elements in a fixed order. Numbers are formatted and parsed with the
 * invariant culture, so a file written on one machine reads back the same on another. Clone
 * round-trips through a fresh XmlDocument.
 */
using System;
using System.Xml;
using System.Globalization;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class GridColorStylization : FeatureTypeStyle
    {
        public GridColorStylization() { }

        public GridColorStylization(XmlNode node) : base(node) 
        {
            for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch(child.Name)
                {
                    case "HillShade":
                        CreateHillShade(child);
                        break;
                    case "TransparencyColor":
                        CreateTransparencyColor(child);
                        break;
                    case "BrightnessFactor":
                        CreateBrightnessFactor(child);
                        break;
                    case "ContrastFactor":
                        CreateContrastFactor(child);
                        break;
                    case "ColorRule":
                        CreateColorRule(child);
                        break;
                    case "ExtendedData1":
                        CreateExtendedData1(child);
                        break;
                }
            }
        }

        /// <summary>
        /// Creates the empty ColorRules list that CreateColorRule appends to; this is the only
        /// shown assignment of ColorRules. The base override is called first.
        /// </summary>
        protected override void InitializeComplexMembers()
        {
            base.InitializeComplexMembers();
            ColorRules = new GridColorRuleCollection();
        }

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            base.AddToDom(doc, node);
            AddHillShadeToDom(doc, node, "HillShade");
            AddTransparencyColorToDom(doc, node, "TransparencyColor");
            AddBrightnessFactorToDom(doc, node, "BrightnessFactor");
            AddContrastFactorToDom(doc, node, "ContrastFactor");
            AddColorRulesToDom(doc, node, "ColorRule");
            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        public override LayerDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement node = doc.CreateElement("GridColorStylization", "");
            doc.AppendChild(node);
            this.AddToDom(doc, node);
            return new GridColorStylization(node);
        }

        private HillShade _HillShade;
        public HillShade HillShade
        {
            get { return _HillShade; }
            // Swaps the ModelChanged hookup from the old HillShade to the new one, so edits inside
            // the current child reach OnChildModelChanged and a replaced child stops reporting.
            set 
            {
                if (_HillShade != null) 
                    _HillShade.ModelChanged -= new EventHandler(OnChildModelChanged);
                _HillShade = value; 
                OnPropertyChanged("HillShade"); 
                if (_HillShade != null) 
                    _HillShade.ModelChanged += new EventHandler(OnChildModelChanged);
            }
        }

        /// <summary>
        /// Written only when a HillShade is present; the wrapper element is appended before the
        /// child fills it.
        /// </summary>
        private void AddHillShadeToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_HillShade != null)
            {
                XmlElement node = doc.CreateElement(name, "");
                parent.AppendChild(node);
                _HillShade.AddToDom(doc, node);
            }
        }

        private void CreateHillShade(XmlNode node)
        {
            this.HillShade = new HillShade(node);
        }
        private string _TransparencyColor_Default = "";

        private string _TransparencyColor = "";
        public string TransparencyColor
        {
            get { return _TransparencyColor; }
            set { _TransparencyColor = value; OnPropertyChanged("TransparencyColor"); }
        }

        private void AddTransparencyColorToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_TransparencyColor_Required ||
                _TransparencyColor != _TransparencyColor_Default)
            {
                XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _TransparencyColor;
                parent.AppendChild(node);
            }
        }

        private void CreateTransparencyColor(XmlNode node)
        {
            this.TransparencyColor = node.InnerText;
        }
        private bool _TransparencyColor_Required = false;
        /// <summary>
        /// A brightness of 0.0 counts as unset: AddBrightnessFactorToDom omits the element at
        /// exactly this value, and a missing element leaves the property at 0.0 on read.
        /// </summary>
        private double _BrightnessFactor_Default = 0.0;

        private double _BrightnessFactor = 0.0;
        public double BrightnessFactor
        {
            get { return _BrightnessFactor; }
            set { _BrightnessFactor = value; OnPropertyChanged("BrightnessFactor"); }
        }

        /// <summary>
        /// Uses an exact double comparison: 0.25 is written as "0.25", while 0.0 writes nothing.
        /// Invariant formatting always uses a period as the decimal separator.
        /// </summary>
        private void AddBrightnessFactorToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_BrightnessFactor_Required ||
                _BrightnessFactor != _BrightnessFactor_Default)
            {
                XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _BrightnessFactor.ToString(CultureInfo.InvariantCulture.NumberFormat);
                parent.AppendChild(node);
            }
        }

        /// <summary>
        /// Double.Parse throws FormatException for text such as "1,5" or an empty element, so a
        /// malformed factor aborts construction.
        /// </summary>
        private void CreateBrightnessFactor(XmlNode node)
        {
            this.BrightnessFactor = Double.Parse(node.InnerText, CultureInfo.InvariantCulture.NumberFormat);
        }
        private bool _BrightnessFactor_Required = false;
        private double _ContrastFactor_Default = 0.0;

        private double _ContrastFactor = 0.0;
        public double ContrastFactor
        {
            get { return _ContrastFactor; }
            set { _ContrastFactor = value; OnPropertyChanged("ContrastFactor"); }
        }

        /// <summary>
        /// Follows the same rule as brightness: written only when it differs from 0.0, with
        /// invariant formatting.
        /// </summary>
        private void AddContrastFactorToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_ContrastFactor_Required ||
                _ContrastFactor != _ContrastFactor_Default)
            {
                XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _ContrastFactor.ToString(CultureInfo.InvariantCulture.NumberFormat);
                parent.AppendChild(node);
            }
        }

        private void CreateContrastFactor(XmlNode node)
        {
            this.ContrastFactor = Double.Parse(node.InnerText, CultureInfo.InvariantCulture.NumberFormat);
        }
        private bool _ContrastFactor_Required = false;

        private GridColorRuleCollection _ColorRules;
        public GridColorRuleCollection ColorRules
        {
            get { return _ColorRules; }
            // Replacing the list moves the CollectionChanged subscription, so adding or removing
            // rules in the current list reaches OnCollectionChanged. The change notification uses
            // the element name "ColorRule".
            set 
            {
                if (_ColorRules != null) 
                    _ColorRules.CollectionChanged -= new System.Collections.Specialized.NotifyCollectionChangedEventHandler(OnCollectionChanged);
                _ColorRules = value; 
                OnPropertyChanged("ColorRule"); 
                if (_ColorRules != null) 
                    _ColorRules.CollectionChanged += new System.Collections.Specialized.NotifyCollectionChangedEventHandler(OnCollectionChanged);
            }
        }

        /// <summary>
        /// Each rule gets its own ColorRule element in list order, so rule order survives a Clone;
        /// an empty list writes none. The list must be non-null here, because foreach over null
        /// throws.
        /// </summary>
        private void AddColorRulesToDom(XmlDocument doc, XmlElement parent, string name)
        {
            foreach (GridColorRule item in this._ColorRules)
            {
                XmlElement node = doc.CreateElement(name, "");
                parent.AppendChild(node);
                item.AddToDom(doc, node);
            }
        }

        /// <summary>
        /// Appends rather than replaces, so every ColorRule child becomes a list entry. This needs
        /// ColorRules to exist before the child loop runs.
        /// </summary>
        private void CreateColorRule(XmlNode node)
        {
            _ColorRules.Add(new GridColorRule(node));
        }
        private string _ExtendedData1_Default = "";

        private string _ExtendedData1 = "";
        public string ExtendedData1
        {
            get { return _ExtendedData1; }
            set { _ExtendedData1 = value; OnPropertyChanged("ExtendedData1"); }
        }

        /// <summary>
        /// ExtendedData1 is copied as markup through InnerXml, so nested elements survive and the
        /// stored text must parse as XML content.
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
