namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    using System;
    using System.Xml;
    using System.Globalization;
    using System.Collections.Generic;
    using System.Windows;
    using System.Collections.Specialized;

    /// <summary>
    /// Represents a 'DrawingLayerDefinition'.
    /// </summary>
    public class DrawingLayerDefinition : BaseLayerDefinition
    {
        #region Attribute, element and complex member storage.

        private string _Sheet_Default = "";
        private string _Sheet = "";
        private bool _Sheet_Required = true;

        private string _LayerFilter_Default = "";
        private string _LayerFilter = "";
        private bool _LayerFilter_Required = false;

        private double _MinScale_Default = 0;
        private double _MinScale = 0;
        private bool _MinScale_Required = false;

        private double _MaxScale_Default = 1000000000000;
        private double _MaxScale = 1000000000000;
        private bool _MaxScale_Required = false;

        private string _ExtendedData1 = "";
        private bool _ExtendedData1_Required = false;
        #endregion

        #region Constructors.

        /// <summary>
        /// Initialized a new instance of the DrawingLayerDefinition class.
        /// </summary>
        public DrawingLayerDefinition()
        {
        }

        /// <summary>
        /// Initialized a new instance of the DrawingLayerDefinition class based over the content of a XmlNode.
        /// </summary>
        /// <param name="node">XML node that contains the information to initialize the object with.</param>
        public DrawingLayerDefinition(System.Xml.XmlNode node) : base(node)
        {
            // Children may appear in any order. Unknown names are skipped. If a scalar element
            // repeats, the last one wins, because each case simply assigns the property.
            for (System.Xml.XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                // Matching is by exact, case-sensitive element name, so "sheet" would be ignored.
                switch (child.Name)
                {
                    // Create element Sheet

                    case "Sheet":
                        CreateSheet(child);
                        break;

                    // Create element LayerFilter

                    case "LayerFilter":
                        CreateLayerFilter(child);
                        break;

                    // Create element MinScale

                    case "MinScale":
                        CreateMinScale(child);
                        break;

                    // Create element MaxScale

                    case "MaxScale":
                        CreateMaxScale(child);
                        break;

                    // Create element ExtendedData1

                    case "ExtendedData1":
                        CreateExtendedData1(child);
                        break;
                }
            }
        }
        #endregion

        #region Methods

        /// <summary>
        /// Saves current instance in XML format to the Xml Node node that is passed as dependency.
        /// </summary>
        /// <param name="doc">Parent xml document.</param>
        /// <param name="node">Node that will hold the information for current instance.</param>
        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            // Base elements are written before this type's own elements, and this type's elements
            // follow in a fixed order. Reading does not depend on that order, but the produced
            // document does.
            base.AddToDom(doc, node);

            // Save element Sheet to XML as 'Sheet'

            AddSheetToDom(doc, node, "Sheet");

            // Save element LayerFilter to XML as 'LayerFilter'

            AddLayerFilterToDom(doc, node, "LayerFilter");

            // Save element MinScale to XML as 'MinScale'

            AddMinScaleToDom(doc, node, "MinScale");

            // Save element MaxScale to XML as 'MaxScale'

            AddMaxScaleToDom(doc, node, "MaxScale");

            // Save element ExtendedData1 to XML as 'ExtendedData1'

            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        /// <summary>
        /// Clones the current class and returns a new instance.
        /// </summary>
        /// <returns>A cloned instance of the current class.</returns>
        public override LayerDefinitionObject Clone()
        {
            // Clone works by writing to a fresh detached document and reading it back. Only state
            // that AddToDom writes survives the copy. Anything left out because it equals its
            // default comes back as that same default.
            XmlDocument doc = new XmlDocument();
            // The element name only labels the scratch node. The constructor reads the children,
            // not this name.
            XmlElement node = doc.CreateElement("DrawingLayerDefinition", String.Empty);
            doc.AppendChild(node);

            AddToDom(doc, node);
            // The copy shares no references with this instance. Any collection or nested object is
            // rebuilt from XML.
            return new DrawingLayerDefinition(node);
        }
        #endregion

        #region Properties

        /// <summary>
        /// Gets a reference to element 'Sheet'.
        /// </summary>

        public string Sheet
        {
            get { return _Sheet; }
            // The setter raises the change notification on every assignment, even when the value
            // is unchanged.
            set { _Sheet = value; OnPropertyChanged("Sheet"); }
        }

        /// <summary>
        /// Sheet is required, so this element is always written, even when empty. An empty Sheet
        /// gives an empty element, which reads back as "".
        /// </summary>
        private void AddSheetToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // A value is written only if it is required or differs from its default. Leaving it
            // out is lossless because a new instance already starts at that default.
            if (_Sheet_Required || _Sheet != _Sheet_Default)
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                node.InnerText = _Sheet.ToString();
                parent.AppendChild(node);
            }
        }

        private void CreateSheet(XmlNode node)
        {
            // InnerText joins all descendant text and drops any markup inside the element.
            Sheet = node.InnerText;
        }

        /// <summary>
        /// Gets a reference to element 'LayerFilter'.
        /// </summary>

        public string LayerFilter
        {
            get { return _LayerFilter; }
            set { _LayerFilter = value; OnPropertyChanged("LayerFilter"); }
        }

        private void AddLayerFilterToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_LayerFilter_Required || _LayerFilter != _LayerFilter_Default)
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                node.InnerText = _LayerFilter.ToString();
                parent.AppendChild(node);
            }
        }

        private void CreateLayerFilter(XmlNode node)
        {
            LayerFilter = node.InnerText;
        }

        /// <summary>
        /// Gets a reference to element 'MinScale'.
        /// </summary>

        public double MinScale
        {
            get { return _MinScale; }
            set { _MinScale = value; OnPropertyChanged("MinScale"); }
        }

        private void AddMinScaleToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // NaN never compares equal to the default, so NaN is always written, as "NaN". The
            // invariant parse reads it back.
            if (_MinScale_Required || _MinScale != _MinScale_Default)
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                // The invariant culture keeps the decimal point fixed, so 1.5 is always written as
                // "1.5" and never as "1,5". The invariant parse in CreateMinScale then reads it
                // back the same way on any machine.
                node.InnerText = _MinScale.ToString(NumberFormatInfo.InvariantInfo);
                parent.AppendChild(node);
            }
        }

        private void CreateMinScale(XmlNode node)
        {
            // An empty or non-numeric element throws FormatException, and a value beyond double's
            // range throws OverflowException. Either one aborts construction of the whole object.
            MinScale = Double.Parse(node.InnerText, NumberFormatInfo.InvariantInfo);
        }

        /// <summary>
        /// Gets a reference to element 'MaxScale'.
        /// </summary>

        public double MaxScale
        {
            get { return _MaxScale; }
            set { _MaxScale = value; OnPropertyChanged("MaxScale"); }
        }

        private void AddMaxScaleToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_MaxScale_Required || _MaxScale != _MaxScale_Default)
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                // The default 1000000000000 is left out. Any other value, such as 5000, is written
                // as "5000".
                node.InnerText = _MaxScale.ToString(NumberFormatInfo.InvariantInfo);
                parent.AppendChild(node);
            }
        }

        private void CreateMaxScale(XmlNode node)
        {
            MaxScale = Double.Parse(node.InnerText, NumberFormatInfo.InvariantInfo);
        }

        /// <summary>
        /// Gets a reference to element 'ExtendedData1'.
        /// </summary>

        public string ExtendedData1
        {
            get { return _ExtendedData1; }
            set { _ExtendedData1 = value; OnPropertyChanged("ExtendedData1"); }
        }

        private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // The test is against "" directly because this member has no separate default field.
            if (_ExtendedData1_Required || _ExtendedData1 != "")
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                // ExtendedData1 is kept as raw markup, not text. Assigning InnerXml parses the
                // string as XML content, so malformed markup throws XmlException here.
                node.InnerXml = _ExtendedData1.ToString();
                parent.AppendChild(node);
            }
        }

        private void CreateExtendedData1(XmlNode node)
        {
            // InnerXml keeps the child markup as is, so unknown extension content round-trips
            // unchanged.
            ExtendedData1 = node.InnerXml;
        }
        #endregion

    }
    /// <summary>
    /// Represents a 'AreaTypeStyle'.
    /// </summary>
    public class AreaTypeStyle : FeatureTypeStyle
    {
        #region Attribute, element and complex member storage.

        private bool _ShowInLegend_Default = true;
        private bool _ShowInLegend = true;
        private bool _ShowInLegend_Required = false;

        private AreaRuleCollection _AreaRules = null;

        private string _ExtendedData1 = "";
        private bool _ExtendedData1_Required = false;
        #endregion

        #region Constructors.

        /// <summary>
        /// Initialized a new instance of the AreaTypeStyle class.
        /// </summary>
        public AreaTypeStyle()
        {
        }

        /// <summary>
        /// Initialized a new instance of the AreaTypeStyle class based over the content of a XmlNode.
        /// </summary>
        /// <param name="node">XML node that contains the information to initialize the object with.</param>
        public AreaTypeStyle(System.Xml.XmlNode node) : base(node)
        {
            for (System.Xml.XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch (child.Name)
                {
                    // Create child element 'AreaRule'

                    case "AreaRule":
                        CreateAreaRule(child);
                        break;

                    // Create element ShowInLegend

                    case "ShowInLegend":
                        CreateShowInLegend(child);
                        break;

                    // Create element ExtendedData1

                    case "ExtendedData1":
                        CreateExtendedData1(child);
                        break;
                }
            }
        }
        #endregion

        #region Methods

        protected override void InitializeComplexMembers()
        {
            base.InitializeComplexMembers();
            // The rule collection goes through the property setter so that this object subscribes
            // to its CollectionChanged events. CreateAreaRule adds to _AreaRules directly and
            // needs this collection to exist first.
            AreaRules = new AreaRuleCollection();
        }
        /// <summary>
        /// Saves current instance in XML format to the Xml Node node that is passed as dependency.
        /// </summary>
        /// <param name="doc">Parent xml document.</param>
        /// <param name="node">Node that will hold the information for current instance.</param>
        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            base.AddToDom(doc, node);

            // Add child element 'AreaRule' to XML

            AddAreaRulesToDom(doc, node, "AreaRule");

            // Save element ShowInLegend to XML as 'ShowInLegend'

            AddShowInLegendToDom(doc, node, "ShowInLegend");

            // Save element ExtendedData1 to XML as 'ExtendedData1'

            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        /// <summary>
        /// Clones the current class and returns a new instance.
        /// </summary>
        /// <returns>A cloned instance of the current class.</returns>
        public override LayerDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement node = doc.CreateElement("AreaTypeStyle", String.Empty);
            doc.AppendChild(node);

            AddToDom(doc, node);
            return new AreaTypeStyle(node);
        }
        #endregion

        #region Properties

        /// <summary>
        /// Gets a reference to element 'AreaRules'.
        /// Summary:
        /// List of conditional rules containing fill color/pattern, outline style, and label based on attribute or property values.This section is not required.
        /// </summary>

        public AreaRuleCollection AreaRules
        {
            get { return _AreaRules; }
            set
            {
                // The handler is detached from the old collection first, so edits to a replaced
                // collection no longer raise events on this object.
                if (_AreaRules != null)
                {
                    _AreaRules.CollectionChanged -= new NotifyCollectionChangedEventHandler(OnCollectionChanged);
                }
                _AreaRules = value;
                // The notification is raised under the name "AreaRule".
                OnPropertyChanged("AreaRule");
                // Assigning null is accepted. The object then holds no collection, and
                // AddAreaRulesToDom would fail when it enumerates it.
                if (_AreaRules != null)
                {
                    _AreaRules.CollectionChanged += new NotifyCollectionChangedEventHandler(OnCollectionChanged);
                }
            }
        }

        /// <summary>
        /// Each rule gets its own "AreaRule" element, written in collection order. An empty
        /// collection writes nothing.
        /// </summary>
        private void AddAreaRulesToDom(XmlDocument doc, XmlElement parent, string name)
        {
            foreach (AreaRule val in _AreaRules)
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                // The node is attached to the parent before the rule fills it. Since it belongs to
                // the same document, the order does not change the resulting XML.
                parent.AppendChild(node);
                val.AddToDom(doc, node);
            }
        }

        private void CreateAreaRule(XmlNode node)
        {
            // Rules are appended in document order, so repeated AreaRule elements all become
            // separate entries.
            _AreaRules.Add(new AreaRule(node));
        }

        /// <summary>
        /// Gets a reference to element 'ShowInLegend'.
        /// Summary:
        /// true if the style will be shown in the legend. The default is true. This section is not required.
        /// </summary>

        public bool ShowInLegend
        {
            get { return _ShowInLegend; }
            set { _ShowInLegend = value; OnPropertyChanged("ShowInLegend"); }
        }

        private void AddShowInLegendToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // ShowInLegend defaults to true and is optional, so only false is written.
            if (_ShowInLegend_Required || _ShowInLegend != _ShowInLegend_Default)
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                // Boolean.ToString gives "True" or "False". Lowercasing yields the XML Schema form
                // "true" or "false".
                node.InnerText = _ShowInLegend.ToString().ToLower();
                parent.AppendChild(node);
            }
        }

        private void CreateShowInLegend(XmlNode node)
        {
            // Boolean.Parse ignores case and surrounding whitespace, but "1" or "0" throw
            // FormatException.
            ShowInLegend = Boolean.Parse(node.InnerText);
        }

        /// <summary>
        /// Gets a reference to element 'ExtendedData1'.
        /// </summary>

        public string ExtendedData1
        {
            get { return _ExtendedData1; }
            set { _ExtendedData1 = value; OnPropertyChanged("ExtendedData1"); }
        }

        private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_ExtendedData1_Required || _ExtendedData1 != "")
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                node.InnerXml = _ExtendedData1.ToString();
                parent.AppendChild(node);
            }
        }

        private void CreateExtendedData1(XmlNode node)
        {
            ExtendedData1 = node.InnerXml;
        }
        #endregion

    }
    /// <summary>
    /// Represents a 'HillShade'.
    /// </summary>
    public class HillShade : LayerDefinitionObject
    {
        #region Attribute, element and complex member storage.

        private string _Band_Default = "";
        private string _Band = "";
        /// <summary>
        /// Band is required, so it is always written, even as an empty element.
        /// </summary>
        private bool _Band_Required = true;

        private double _Azimuth_Default = 0;
        private double _Azimuth = 0;
        /// <summary>
        /// Azimuth is required, so it is written even when it equals the default 0.
        /// </summary>
        private bool _Azimuth_Required = true;

        private double _Altitude_Default = 90;
        private double _Altitude = 90;
        /// <summary>
        /// Altitude is required, so it is written even when it equals the default 90.
        /// </summary>
        private bool _Altitude_Required = true;

        private double _ScaleFactor_Default = 1;
        private double _ScaleFactor = 1;
        /// <summary>
        /// ScaleFactor is optional and is left out when it equals 1.
        /// </summary>
        private bool _ScaleFactor_Required = false;

        private string _ExtendedData1 = "";
        private bool _ExtendedData1_Required = false;
        #endregion

        #region Constructors.

        /// <summary>
        /// Initialized a new instance of the HillShade class.
        /// </summary>
        public HillShade()
        {
        }

        /// <summary>
        /// Initialized a new instance of the HillShade class based over the content of a XmlNode.
        /// </summary>
        /// <param name="node">XML node that contains the information to initialize the object with.</param>
        public HillShade(System.Xml.XmlNode node) : base(node)
        {
            // Children may come in any order, and unknown elements are ignored. Any element absent
            // from the XML keeps its field default.
            for (System.Xml.XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch (child.Name)
                {
                    // Create element Band

                    case "Band":
                        CreateBand(child);
                        break;

                    // Create element Azimuth

                    case "Azimuth":
                        CreateAzimuth(child);
                        break;

                    // Create element Altitude

                    case "Altitude":
                        CreateAltitude(child);
                        break;

                    // Create element ScaleFactor

                    case "ScaleFactor":
                        CreateScaleFactor(child);
                        break;

                    // Create element ExtendedData1

                    case "ExtendedData1":
                        CreateExtendedData1(child);
                        break;
                }
            }
        }
        #endregion

        #region Methods

        /// <summary>
        /// Saves current instance in XML format to the Xml Node node that is passed as dependency.
        /// </summary>
        /// <param name="doc">Parent xml document.</param>
        /// <param name="node">Node that will hold the information for current instance.</param>
        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            // Save element Band to XML as 'Band'

            AddBandToDom(doc, node, "Band");

            // Save element Azimuth to XML as 'Azimuth'

            AddAzimuthToDom(doc, node, "Azimuth");

            // Save element Altitude to XML as 'Altitude'

            AddAltitudeToDom(doc, node, "Altitude");

            // Save element ScaleFactor to XML as 'ScaleFactor'

            AddScaleFactorToDom(doc, node, "ScaleFactor");

            // Save element ExtendedData1 to XML as 'ExtendedData1'

            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        /// <summary>
        /// Clones the current class and returns a new instance.
        /// </summary>
        /// <returns>A cloned instance of the current class.</returns>
        public override LayerDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement node = doc.CreateElement("HillShade", String.Empty);
            doc.AppendChild(node);

            AddToDom(doc, node);
            return new HillShade(node);
        }
        #endregion

        #region Properties

        /// <summary>
        /// Gets a reference to element 'Band'.
        /// </summary>

        public string Band
        {
            get { return _Band; }
            set { _Band = value; OnPropertyChanged("Band"); }
        }

        private void AddBandToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_Band_Required || _Band != _Band_Default)
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                node.InnerText = _Band.ToString();
                parent.AppendChild(node);
            }
        }

        private void CreateBand(XmlNode node)
        {
            Band = node.InnerText;
        }

        /// <summary>
        /// Gets a reference to element 'Azimuth'.
        /// </summary>

        public double Azimuth
        {
            get { return _Azimuth; }
            set { _Azimuth = value; OnPropertyChanged("Azimuth"); }
        }

        private void AddAzimuthToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_Azimuth_Required || _Azimuth != _Azimuth_Default)
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                node.InnerText = _Azimuth.ToString(NumberFormatInfo.InvariantInfo);
                parent.AppendChild(node);
            }
        }

        private void CreateAzimuth(XmlNode node)
        {
            // An empty Azimuth element throws FormatException, because Double.Parse does not
            // accept "".
            Azimuth = Double.Parse(node.InnerText, NumberFormatInfo.InvariantInfo);
        }

        /// <summary>
        /// Gets a reference to element 'Altitude'.
        /// </summary>

        public double Altitude
        {
            get { return _Altitude; }
            set { _Altitude = value; OnPropertyChanged("Altitude"); }
        }

        private void AddAltitudeToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_Altitude_Required || _Altitude != _Altitude_Default)
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                node.InnerText = _Altitude.ToString(NumberFormatInfo.InvariantInfo);
                parent.AppendChild(node);
            }
        }

        private void CreateAltitude(XmlNode node)
        {
            Altitude = Double.Parse(node.InnerText, NumberFormatInfo.InvariantInfo);
        }

        /// <summary>
        /// Gets a reference to element 'ScaleFactor'.
        /// </summary>

        public double ScaleFactor
        {
            get { return _ScaleFactor; }
            set { _ScaleFactor = value; OnPropertyChanged("ScaleFactor"); }
        }

        private void AddScaleFactorToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_ScaleFactor_Required || _ScaleFactor != _ScaleFactor_Default)
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                node.InnerText = _ScaleFactor.ToString(NumberFormatInfo.InvariantInfo);
                parent.AppendChild(node);
            }
        }

        private void CreateScaleFactor(XmlNode node)
        {
            ScaleFactor = Double.Parse(node.InnerText, NumberFormatInfo.InvariantInfo);
        }

        /// <summary>
        /// Gets a reference to element 'ExtendedData1'.
        /// </summary>

        public string ExtendedData1
        {
            get { return _ExtendedData1; }
            set { _ExtendedData1 = value; OnPropertyChanged("ExtendedData1"); }
        }

        private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_ExtendedData1_Required || _ExtendedData1 != "")
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                node.InnerXml = _ExtendedData1.ToString();
                parent.AppendChild(node);
            }
        }

        private void CreateExtendedData1(XmlNode node)
        {
            ExtendedData1 = node.InnerXml;
        }
        #endregion

    }
    /// <summary>
    /// Represents a 'FontSymbol'.
    /// </summary>
    public class FontSymbol : Symbol
    {
        #region Attribute, element and complex member storage.

        private string _FontName_Default = "Arial";
        private string _FontName = "Arial";
        /// <summary>
        /// FontName is required, so "Arial" is written even though it equals the default.
        /// </summary>
        private bool _FontName_Required = true;

        private string _Character_Default = "";
        private string _Character = "";
        /// <summary>
        /// Character is required, so an empty value still produces an empty element.
        /// </summary>
        private bool _Character_Required = true;

        private bool _Bold_Default = false;
        private bool _Bold = false;
        private bool _Bold_Required = false;

        private bool _Italic_Default = false;
        private bool _Italic = false;
        private bool _Italic_Required = false;

        private bool _Underlined_Default = false;
        private bool _Underlined = false;
        private bool _Underlined_Required = false;

        private string _ForegroundColor_Default = "ff000000";
        private string _ForegroundColor = "ff000000";
        /// <summary>
        /// ForegroundColor is required, so "ff000000" is still written although it equals the
        /// default. The string is stored and written as given, without any check on its format.
        /// </summary>
        private bool _ForegroundColor_Required = true;

        private string _ExtendedData1 = "";
        private bool _ExtendedData1_Required = false;
        #endregion

        #region Constructors.

        /// <summary>
        /// Initialized a new instance of the FontSymbol class.
        /// </summary>
        public FontSymbol()
        {
        }

        /// <summary>
        /// Initialized a new instance of the FontSymbol class based over the content of a XmlNode.
        /// </summary>
        /// <param name="node">XML node that contains the information to initialize the object with.</param>
        public FontSymbol(System.Xml.XmlNode node) : base(node)
        {
            for (System.Xml.XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch (child.Name)
                {
                    // Create element FontName

                    case "FontName":
                        CreateFontName(child);
                        break;

                    // Create element Character

                    case "Character":
                        CreateCharacter(child);
                        break;

                    // Create element Bold

                    case "Bold":
                        CreateBold(child);
                        break;

                    // Create element Italic

                    case "Italic":
                        CreateItalic(child);
                        break;

                    // Create element Underlined

                    case "Underlined":
                        CreateUnderlined(child);
                        break;

                    // Create element ForegroundColor

                    case "ForegroundColor":
                        CreateForegroundColor(child);
                        break;

                    // Create element ExtendedData1

                    case "ExtendedData1":
                        CreateExtendedData1(child);
                        break;
                }
            }
        }
        #endregion

        #region Methods

        /// <summary>
        /// Saves current instance in XML format to the Xml Node node that is passed as dependency.
        /// </summary>
        /// <param name="doc">Parent xml document.</param>
        /// <param name="node">Node that will hold the information for current instance.</param>
        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            base.AddToDom(doc, node);

            // Save element FontName to XML as 'FontName'

            AddFontNameToDom(doc, node, "FontName");

            // Save element Character to XML as 'Character'

            AddCharacterToDom(doc, node, "Character");

            // Save element Bold to XML as 'Bold'

            AddBoldToDom(doc, node, "Bold");

            // Save element Italic to XML as 'Italic'

            AddItalicToDom(doc, node, "Italic");

            // Save element Underlined to XML as 'Underlined'

            AddUnderlinedToDom(doc, node, "Underlined");

            // Save element ForegroundColor to XML as 'ForegroundColor'

            AddForegroundColorToDom(doc, node, "ForegroundColor");

            // Save element ExtendedData1 to XML as 'ExtendedData1'

            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        /// <summary>
        /// Clones the current class and returns a new instance.
        /// </summary>
        /// <returns>A cloned instance of the current class.</returns>
        public override LayerDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement node = doc.CreateElement("FontSymbol", String.Empty);
            doc.AppendChild(node);

            AddToDom(doc, node);
            return new FontSymbol(node);
        }
        #endregion

        #region Properties

        /// <summary>
        /// Gets a reference to element 'FontName'.
        /// Summary:
        /// Name of font to use to displays the character, such as "Arial".
        /// </summary>

        public string FontName
        {
            get { return _FontName; }
            set { _FontName = value; OnPropertyChanged("FontName"); }
        }

        private void AddFontNameToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_FontName_Required || _FontName != _FontName_Default)
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                node.InnerText = _FontName.ToString();
                parent.AppendChild(node);
            }
        }

        private void CreateFontName(XmlNode node)
        {
            FontName = node.InnerText;
        }

        /// <summary>
        /// Gets a reference to element 'Character'.
        /// Summary:
        /// The character in the font to be used.
        /// </summary>

        public string Character
        {
            get { return _Character; }
            set { _Character = value; OnPropertyChanged("Character"); }
        }

        private void AddCharacterToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_Character_Required || _Character != _Character_Default)
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                // InnerText escapes markup characters, so a character like "<" is stored as an
                // entity and reads back unchanged.
                node.InnerText = _Character.ToString();
                parent.AppendChild(node);
            }
        }

        private void CreateCharacter(XmlNode node)
        {
            Character = node.InnerText;
        }

        /// <summary>
        /// Gets a reference to element 'Bold'.
        /// Summary:
        /// true if the symbol should be 'drawn' in a bold font face; otherwise, false.
        /// </summary>

        public bool Bold
        {
            get { return _Bold; }
            set { _Bold = value; OnPropertyChanged("Bold"); }
        }

        private void AddBoldToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_Bold_Required || _Bold != _Bold_Default)
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                // Bold is optional and defaults to false, so the element appears only when it is
                // true, as "true".
                node.InnerText = _Bold.ToString().ToLower();
                parent.AppendChild(node);
            }
        }

        private void CreateBold(XmlNode node)
        {
            Bold = Boolean.Parse(node.InnerText);
        }

        /// <summary>
        /// Gets a reference to element 'Italic'.
        /// Summary:
        /// true if the symbol should be 'drawn' in an italic font face; otherwise, false.
        /// </summary>

        public bool Italic
        {
            get { return _Italic; }
            set { _Italic = value; OnPropertyChanged("Italic"); }
        }

        private void AddItalicToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_Italic_Required || _Italic != _Italic_Default)
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                node.InnerText = _Italic.ToString().ToLower();
                parent.AppendChild(node);
            }
        }

        private void CreateItalic(XmlNode node)
        {
            Italic = Boolean.Parse(node.InnerText);
        }

        /// <summary>
        /// Gets a reference to element 'Underlined'.
        /// Summary:
        /// true if the symbol should be 'drawn' as underlined; otherwise, false.
        /// </summary>

        public bool Underlined
        {
            get { return _Underlined; }
            set { _Underlined = value; OnPropertyChanged("Underlined"); }
        }

        private void AddUnderlinedToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_Underlined_Required || _Underlined != _Underlined_Default)
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                node.InnerText = _Underlined.ToString().ToLower();
                parent.AppendChild(node);
            }
        }

        private void CreateUnderlined(XmlNode node)
        {
            Underlined = Boolean.Parse(node.InnerText);
        }

        /// <summary>
        /// Gets a reference to element 'ForegroundColor'.
        /// </summary>

        public string ForegroundColor
        {
            get { return _ForegroundColor; }
            set { _ForegroundColor = value; OnPropertyChanged("ForegroundColor"); }
        }

        private void AddForegroundColorToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_ForegroundColor_Required || _ForegroundColor != _ForegroundColor_Default)
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                node.InnerText = _ForegroundColor.ToString();
                parent.AppendChild(node);
            }
        }

        private void CreateForegroundColor(XmlNode node)
        {
            // The color string is taken as read. No format or length check is applied.
            ForegroundColor = node.InnerText;
        }

        /// <summary>
        /// Gets a reference to element 'ExtendedData1'.
        /// </summary>

        public string ExtendedData1
        {
            get { return _ExtendedData1; }
            set { _ExtendedData1 = value; OnPropertyChanged("ExtendedData1"); }
        }

        private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_ExtendedData1_Required || _ExtendedData1 != "")
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                node.InnerXml = _ExtendedData1.ToString();
                parent.AppendChild(node);
            }
        }

        private void CreateExtendedData1(XmlNode node)
        {
            ExtendedData1 = node.InnerXml;
        }
        #endregion

    }
    /// <summary>
    /// Represents a 'PointTypeStyle'.
    /// </summary>
    public class PointTypeStyle : FeatureTypeStyle
    {
        #region Attribute, element and complex member storage.

        private bool _DisplayAsText_Default = false;
        private bool _DisplayAsText = false;
        /// <summary>
        /// DisplayAsText is required, so it is written as "false" even at its default.
        /// </summary>
        private bool _DisplayAsText_Required = true;

        private bool _AllowOverpost_Default = false;
        private bool _AllowOverpost = false;
        /// <summary>
        /// AllowOverpost is required, so it is written even when false.
        /// </summary>
        private bool _AllowOverpost_Required = true;

        private bool _ShowInLegend_Default = true;
        private bool _ShowInLegend = true;
        private bool _ShowInLegend_Required = false;

        private PointRuleCollection _PointRules = null;

        private string _ExtendedData1 = "";
        private bool _ExtendedData1_Required = false;
        #endregion

        #region Constructors.

        /// <summary>
        /// Initialized a new instance of the PointTypeStyle class.
        /// </summary>
        public PointTypeStyle()
        {
        }

        /// <summary>
        /// Initialized a new instance of the PointTypeStyle class based over the content of a XmlNode.
        /// </summary>
        /// <param name="node">XML node that contains the information to initialize the object with.</param>
        public PointTypeStyle(System.Xml.XmlNode node) : base(node)
        {
            for (System.Xml.XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch (child.Name)
                {
                    // Create element DisplayAsText

                    case "DisplayAsText":
                        CreateDisplayAsText(child);
                        break;

                    // Create element AllowOverpost

                    case "AllowOverpost":
                        CreateAllowOverpost(child);
                        break;

                    // Create child element 'PointRule'

                    case "PointRule":
                        CreatePointRule(child);
                        break;

                    // Create element ShowInLegend

                    case "ShowInLegend":
                        CreateShowInLegend(child);
                        break;

                    // Create element ExtendedData1

                    case "ExtendedData1":
                        CreateExtendedData1(child);
                        break;
                }
            }
        }
        #endregion

        #region Methods

        protected override void InitializeComplexMembers()
        {
            base.InitializeComplexMembers();
            // The point rule collection goes through the setter so that its change events are
            // forwarded through OnCollectionChanged. CreatePointRule depends on this collection
            // existing.
            PointRules = new PointRuleCollection();
        }
        /// <summary>
        /// Saves current instance in XML format to the Xml Node node that is passed as dependency.
        /// </summary>
        /// <param name="doc">Parent xml document.</param>
        /// <param name="node">Node that will hold the information for current instance.</param>
        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            // Base elements come first, then DisplayAsText, AllowOverpost, the rules, ShowInLegend
            // and ExtendedData1, in that order.
            base.AddToDom(doc, node);

            // Save element DisplayAsText to XML as 'DisplayAsText'

            AddDisplayAsTextToDom(doc, node, "DisplayAsText");

            // Save element AllowOverpost to XML as 'AllowOverpost'

            AddAllowOverpostToDom(doc, node, "AllowOverpost");

            // Add child element 'PointRule' to XML

            AddPointRulesToDom(doc, node, "PointRule");

            // Save element ShowInLegend to XML as 'ShowInLegend'

            AddShowInLegendToDom(doc, node, "ShowInLegend");

            // Save element ExtendedData1 to XML as 'ExtendedData1'

            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        /// <summary>
        /// Clones the current class and returns a new instance.
        /// </summary>
        /// <returns>A cloned instance of the current class.</returns>
        public override LayerDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement node = doc.CreateElement("PointTypeStyle", String.Empty);
            doc.AppendChild(node);

            AddToDom(doc, node);
            return new PointTypeStyle(node);
        }
        #endregion

        #region Properties

        /// <summary>
        /// Gets a reference to element 'DisplayAsText'.
        /// Summary:
        /// When set to true, text will be drawn for point features in this style instead of the point symbology. The default is false. Cannot be specified if labels included in rule. This section is not required.
        /// </summary>

        public bool DisplayAsText
        {
            get { return _DisplayAsText; }
            set { _DisplayAsText = value; OnPropertyChanged("DisplayAsText"); }
        }

        private void AddDisplayAsTextToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_DisplayAsText_Required || _DisplayAsText != _DisplayAsText_Default)
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                node.InnerText = _DisplayAsText.ToString().ToLower();
                parent.AppendChild(node);
            }
        }

        private void CreateDisplayAsText(XmlNode node)
        {
            DisplayAsText = Boolean.Parse(node.InnerText);
        }

        /// <summary>
        /// Gets a reference to element 'AllowOverpost'.
        /// Summary:
        /// if false, point features will not be drawn if they overlap previously drawn symbology. The default is false. This section is not required.
        /// </summary>

        public bool AllowOverpost
        {
            get { return _AllowOverpost; }
            set { _AllowOverpost = value; OnPropertyChanged("AllowOverpost"); }
        }

        private void AddAllowOverpostToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_AllowOverpost_Required || _AllowOverpost != _AllowOverpost_Default)
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                node.InnerText = _AllowOverpost.ToString().ToLower();
                parent.AppendChild(node);
            }
        }

        private void CreateAllowOverpost(XmlNode node)
        {
            AllowOverpost = Boolean.Parse(node.InnerText);
        }

        /// <summary>
        /// Gets a reference to element 'PointRules'.
        /// Summary:
        /// List of conditional rules containing point symbol and the conditional expression used to determined which of the listed rules to apply.
        /// </summary>

        public PointRuleCollection PointRules
        {
            get { return _PointRules; }
            set
            {
                if (_PointRules != null)
                {
                    // The old collection is unsubscribed before it is replaced, so it stops
                    // raising events through this object.
                    _PointRules.CollectionChanged -= new NotifyCollectionChangedEventHandler(OnCollectionChanged);
                }
                _PointRules = value;
                // The notification is raised under the name "PointRule".
                OnPropertyChanged("PointRule");
                if (_PointRules != null)
                {
                    _PointRules.CollectionChanged += new NotifyCollectionChangedEventHandler(OnCollectionChanged);
                }
            }
        }

        private void AddPointRulesToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // One "PointRule" element is written per rule, in collection order. An empty list
            // writes none.
            foreach (PointRule val in _PointRules)
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                parent.AppendChild(node);
                val.AddToDom(doc, node);
            }
        }

        private void CreatePointRule(XmlNode node)
        {
            // Rules are appended in the order they appear, and repeated elements are all kept.
            _PointRules.Add(new PointRule(node));
        }

        /// <summary>
        /// Gets a reference to element 'ShowInLegend'.
        /// Summary:
        /// true if the style will be shown in the legend. The default is true. This section is not required.
        /// </summary>

        public bool ShowInLegend
        {
            get { return _ShowInLegend; }
            set { _ShowInLegend = value; OnPropertyChanged("ShowInLegend"); }
        }

        private void AddShowInLegendToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_ShowInLegend_Required || _ShowInLegend != _ShowInLegend_Default)
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                node.InnerText = _ShowInLegend.ToString().ToLower();
                parent.AppendChild(node);
            }
        }

        private void CreateShowInLegend(XmlNode node)
        {
            ShowInLegend = Boolean.Parse(node.InnerText);
        }

        /// <summary>
        /// Gets a reference to element 'ExtendedData1'.
        /// </summary>

        public string ExtendedData1
        {
            get { return _ExtendedData1; }
            set { _ExtendedData1 = value; OnPropertyChanged("ExtendedData1"); }
        }

        private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_ExtendedData1_Required || _ExtendedData1 != "")
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                node.InnerXml = _ExtendedData1.ToString();
                parent.AppendChild(node);
            }
        }

        private void CreateExtendedData1(XmlNode node)
        {
            ExtendedData1 = node.InnerXml;
        }
        #endregion

    }
    /// <summary>
    /// Represents a 'CompositeSymbolization'.
    /// </summary>
    public class CompositeSymbolization : LayerDefinitionObject
    {
        #region Attribute, element and complex member storage.

        /// <summary>
        /// This stays null until InitializeComplexMembers assigns it through the setter.
        /// </summary>
        private SymbolInstanceCollection _SymbolInstances = null;

        private string _ExtendedData1 = "";
        private bool _ExtendedData1_Required = false;
        #endregion

        #region Constructors.

        /// <summary>
        /// Initialized a new instance of the CompositeSymbolization class.
        /// </summary>
        public CompositeSymbolization()
        {
        }

        /// <summary>
        /// Initialized a new instance of the CompositeSymbolization class based over the content of a XmlNode.
        /// </summary>
        /// <param name="node">XML node that contains the information to initialize the object with.</param>
        public CompositeSymbolization(System.Xml.XmlNode node) : base(node)
        {
            for (System.Xml.XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch (child.Name)
                {
                    // Create child element 'SymbolInstance'

                    case "SymbolInstance":
                        CreateSymbolInstance(child);
                        break;

                    // Create element ExtendedData1

                    case "ExtendedData1":
                        CreateExtendedData1(child);
                        break;
                }
            }
        }
        #endregion

        #region Methods

        protected override void InitializeComplexMembers()
        {
            base.InitializeComplexMembers();
            // The setter attaches the collection-changed handler, and CreateSymbolInstance adds to
            // this field directly.
            SymbolInstances = new SymbolInstanceCollection();
        }
        /// <summary>
        /// Saves current instance in XML format to the Xml Node node that is passed as dependency.
        /// </summary>
        /// <param name="doc">Parent xml document.</param>
        /// <param name="node">Node that will hold the information for current instance.</param>
        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            // Add child element 'SymbolInstance' to XML

            AddSymbolInstancesToDom(doc, node, "SymbolInstance");

            // Save element ExtendedData1 to XML as 'ExtendedData1'

            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        /// <summary>
        /// Clones the current class and returns a new instance.
        /// </summary>
        /// <returns>A cloned instance of the current class.</returns>
        public override LayerDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement node = doc.CreateElement("CompositeSymbolization", String.Empty);
            doc.AppendChild(node);

            AddToDom(doc, node);
            // The copy is rebuilt from the written XML, so each symbol instance is a fresh object
            // and not a shared reference.
            return new CompositeSymbolization(node);
        }
        #endregion

        #region Properties

        /// <summary>
        /// Gets a reference to element 'SymbolInstances'.
        /// Summary:
        /// The list of symbols that comprise the composite symbol.
        /// </summary>

        public SymbolInstanceCollection SymbolInstances
        {
            get { return _SymbolInstances; }
            set
            {
                if (_SymbolInstances != null)
                {
                    // The handler is detached from the previous collection so that it no longer
                    // reports into this object.
                    _SymbolInstances.CollectionChanged -= new NotifyCollectionChangedEventHandler(OnCollectionChanged);
                }
                _SymbolInstances = value;
                // The notification is raised under the name "SymbolInstance".
                OnPropertyChanged("SymbolInstance");
                if (_SymbolInstances != null)
                {
                    _SymbolInstances.CollectionChanged += new NotifyCollectionChangedEventHandler(OnCollectionChanged);
                }
            }
        }

        private void AddSymbolInstancesToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Each symbol instance is written as its own element, in collection order. Nothing is
            // written for an empty list.
            foreach (SymbolInstance val in _SymbolInstances)
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                parent.AppendChild(node);
                val.AddToDom(doc, node);
            }
        }

        private void CreateSymbolInstance(XmlNode node)
        {
            // Instances are appended in document order, and duplicates are kept as separate
            // entries.
            _SymbolInstances.Add(new SymbolInstance(node));
        }

        /// <summary>
        /// Gets a reference to element 'ExtendedData1'.
        /// </summary>

        public string ExtendedData1
        {
            get { return _ExtendedData1; }
            set { _ExtendedData1 = value; OnPropertyChanged("ExtendedData1"); }
        }

        private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_ExtendedData1_Required || _ExtendedData1 != "")
            {
                XmlElement node = doc.CreateElement(name, String.Empty);
                node.InnerXml = _ExtendedData1.ToString();
                parent.AppendChild(node);
            }
        }

        private void CreateExtendedData1(XmlNode node)
        {
            ExtendedData1 = node.InnerXml;
        }
        #endregion

    }
}
