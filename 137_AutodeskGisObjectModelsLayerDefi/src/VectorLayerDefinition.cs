/*
 * Describes a vector layer with string fields FeatureName, Filter, Geometry, Url and ToolTip, an
 * enum FeatureNameType, a list of name/string pairs, a list of VectorScaleRange objects and a raw
 * XML extension block. The node constructor walks the child elements and routes each by name. List
 * elements such as PropertyMapping and VectorScaleRange are appended one per element in document
 * order, while scalar ones keep the last occurrence. AddToDom writes the base content first, then
 * each field in a fixed order. Both lists must hold collections before parsing;
 * InitializeComplexMembers assigns empty ones. Clone deep-copies the layer by an XML round trip.
 */
using System;
using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class VectorLayerDefinition : BaseLayerDefinition
    {
        /// <summary>
        /// FeatureName is required, so it is written even when empty; FeatureNameType and Geometry
        /// work the same way.
        /// </summary>
        private string _FeatureName_Default = "";
        private string _FeatureName = "";
        private bool _FeatureName_Required = true;

        /// <summary>
        /// No initializer, so both fields start at the enum's zero value and a fresh object equals
        /// the default, yet the required flag still forces output.
        /// </summary>
        private FeatureNameType _FeatureNameType_Default;
        private FeatureNameType _FeatureNameType;
        private bool _FeatureNameType_Required = true;

        private string _Filter_Default = "";
        private string _Filter = "";
        /// <summary>
        /// Not required, so Filter is left out while it equals its default, and reading such XML
        /// leaves the field at its initial value.
        /// </summary>
        private bool _Filter_Required;

        /// <summary>
        /// Starts null; InitializeComplexMembers and the setter manage it.
        /// </summary>
        private NameStringPairCollection _PropertyMappings;

        private string _Geometry_Default = "";
        private string _Geometry = "";
        private bool _Geometry_Required = true;

        private string _Url_Default = "";
        private string _Url = "";
        private bool _Url_Required;

        private string _ToolTip_Default = "";
        private string _ToolTip = "";
        private bool _ToolTip_Required;

        private VectorScaleRangeCollection _VectorScaleRanges;

        private string _ExtendedData1 = "";
        private bool _ExtendedData1_Required;

        public VectorLayerDefinition()
        {
        }

        public VectorLayerDefinition(XmlNode node)
            : base(node)
        {
            // Unknown children are skipped. A second FeatureName replaces the first, but each
            // PropertyMapping adds an entry.
            XmlNode child = node.FirstChild;
            while (child != null)
            {
                switch (child.Name)
                {
                    case "FeatureName":
                        this.CreateFeatureName(child);
                        break;

                    case "FeatureNameType":
                        this.CreateFeatureNameType(child);
                        break;

                    case "Filter":
                        this.CreateFilter(child);
                        break;

                    case "PropertyMapping":
                        this.CreatePropertyMapping(child);
                        break;

                    case "Geometry":
                        this.CreateGeometry(child);
                        break;

                    case "Url":
                        this.CreateUrl(child);
                        break;

                    case "ToolTip":
                        this.CreateToolTip(child);
                        break;

                    case "VectorScaleRange":
                        this.CreateVectorScaleRange(child);
                        break;

                    case "ExtendedData1":
                        this.CreateExtendedData1(child);
                        break;

                }
                child = child.NextSibling;
            }
        }

        protected override void InitializeComplexMembers()
        {
            base.InitializeComplexMembers();

            // Set through the properties so each new list's CollectionChanged is wired to
            // OnCollectionChanged.
            this.PropertyMappings = new NameStringPairCollection();
            this.VectorScaleRanges = new VectorScaleRangeCollection();
        }

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            // Base content comes first, then this type's elements in the order below.
            base.AddToDom(doc, node);

            this.AddFeatureNameToDom(doc, node, "FeatureName");

            this.AddFeatureNameTypeToDom(doc, node, "FeatureNameType");

            this.AddFilterToDom(doc, node, "Filter");

            // This call's position places the repeated PropertyMapping elements between Filter and
            // Geometry; for example, two pairs give two PropertyMapping elements right after
            // Filter.
            this.AddPropertyMappingsToDom(doc, node, "PropertyMapping");

            this.AddGeometryToDom(doc, node, "Geometry");

            this.AddUrlToDom(doc, node, "Url");

            this.AddToolTipToDom(doc, node, "ToolTip");

            this.AddVectorScaleRangesToDom(doc, node, "VectorScaleRange");

            this.AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        public override LayerDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement el = doc.CreateElement("VectorLayerDefinition", "");
            doc.AppendChild(el);
            this.AddToDom(doc, el);
            return new VectorLayerDefinition(el);
        }

        public string FeatureName
        {
            get { return this._FeatureName; }
            set
            {
                this._FeatureName = value;
                OnPropertyChanged("FeatureName");
            }
        }

        private void AddFeatureNameToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Required, so the element is written even for an empty name.
            if (this._FeatureName_Required || this._FeatureName != this._FeatureName_Default)
            {
                XmlElement el = doc.CreateElement(name, "");
                el.InnerText = this._FeatureName;
                parent.AppendChild(el);
            }
        }

        private void CreateFeatureName(System.Xml.XmlNode node)
        {
            this.FeatureName = node.InnerText;
        }

        public FeatureNameType FeatureNameType
        {
            get { return this._FeatureNameType; }
            set
            {
                this._FeatureNameType = value;
                OnPropertyChanged("FeatureNameType");
            }
        }

        private void AddFeatureNameTypeToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (this._FeatureNameType_Required || this._FeatureNameType != this._FeatureNameType_Default)
            {
                XmlElement el = doc.CreateElement(name, "");
                // Enum.ToString writes the member name, or the number if the value matches no
                // named member.
                el.InnerText = this._FeatureNameType.ToString();
                parent.AppendChild(el);
            }
        }

        private void CreateFeatureNameType(System.Xml.XmlNode node)
        {
            // The field's runtime type supplies the enum type to parse into. Enum.Parse is
            // case-sensitive in this overload, throws ArgumentException for an unknown name and
            // also accepts a numeric string.
            this.FeatureNameType = (FeatureNameType)Enum.Parse(this._FeatureNameType.GetType(), node.InnerText);
        }

        public string Filter
        {
            get { return this._Filter; }
            set
            {
                this._Filter = value;
                OnPropertyChanged("Filter");
            }
        }

        private void AddFilterToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Omitted while Filter equals its default.
            if (this._Filter_Required || this._Filter != this._Filter_Default)
            {
                XmlElement el = doc.CreateElement(name, "");
                el.InnerText = this._Filter;
                parent.AppendChild(el);
            }
        }

        private void CreateFilter(System.Xml.XmlNode node)
        {
            this.Filter = node.InnerText;
        }

        public NameStringPairCollection PropertyMappings
        {
            get { return this._PropertyMappings; }
            set
            {
                // Unsubscribes from the old list before replacing it, so a discarded list can no
                // longer trigger OnCollectionChanged. The change notice is named "PropertyMapping"
                // after the XML element, not after the property.
                if (this._PropertyMappings != null)
                {
                    this._PropertyMappings.CollectionChanged -= this.OnCollectionChanged;
                }
                this._PropertyMappings = value;
                OnPropertyChanged("PropertyMapping");
                if (this._PropertyMappings != null)
                {
                    this._PropertyMappings.CollectionChanged += this.OnCollectionChanged;
                }
            }
        }

        private void AddPropertyMappingsToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Writes one PropertyMapping element per pair, each filled by the pair itself; an
            // empty list writes nothing.
            foreach (NameStringPair elem in this._PropertyMappings)
            {
                XmlElement el = doc.CreateElement(name, "");
                parent.AppendChild(el);
                elem.AddToDom(doc, el);
            }
        }

        private void CreatePropertyMapping(System.Xml.XmlNode node)
        {
            // Precondition: _PropertyMappings is non-null; otherwise Add throws
            // NullReferenceException.
            this._PropertyMappings.Add(new NameStringPair(node));
        }

        public string Geometry
        {
            get { return this._Geometry; }
            set
            {
                this._Geometry = value;
                OnPropertyChanged("Geometry");
            }
        }

        private void AddGeometryToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Required, so the element is always written.
            if (this._Geometry_Required || this._Geometry != this._Geometry_Default)
            {
                XmlElement el = doc.CreateElement(name, "");
                el.InnerText = this._Geometry;
                parent.AppendChild(el);
            }
        }

        private void CreateGeometry(System.Xml.XmlNode node)
        {
            this.Geometry = node.InnerText;
        }

        public string Url
        {
            get { return this._Url; }
            set
            {
                this._Url = value;
                OnPropertyChanged("Url");
            }
        }

        private void AddUrlToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Url and ToolTip are optional and are omitted while they equal their defaults.
            if (this._Url_Required || this._Url != this._Url_Default)
            {
                XmlElement el = doc.CreateElement(name, "");
                el.InnerText = this._Url;
                parent.AppendChild(el);
            }
        }

        private void CreateUrl(System.Xml.XmlNode node)
        {
            this.Url = node.InnerText;
        }

        public string ToolTip
        {
            get { return this._ToolTip; }
            set
            {
                this._ToolTip = value;
                OnPropertyChanged("ToolTip");
            }
        }

        private void AddToolTipToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Omitted while ToolTip equals its default.
            if (this._ToolTip_Required || this._ToolTip != this._ToolTip_Default)
            {
                XmlElement el = doc.CreateElement(name, "");
                el.InnerText = this._ToolTip;
                parent.AppendChild(el);
            }
        }

        private void CreateToolTip(System.Xml.XmlNode node)
        {
            this.ToolTip = node.InnerText;
        }

        public VectorScaleRangeCollection VectorScaleRanges
        {
            get { return this._VectorScaleRanges; }
            set
            {
                // Same detach-then-attach wiring as PropertyMappings. The change notice is named
                // "VectorScaleRange".
                if (this._VectorScaleRanges != null)
                {
                    this._VectorScaleRanges.CollectionChanged -= this.OnCollectionChanged;
                }
                this._VectorScaleRanges = value;
                OnPropertyChanged("VectorScaleRange");
                if (this._VectorScaleRanges != null)
                {
                    this._VectorScaleRanges.CollectionChanged += this.OnCollectionChanged;
                }
            }
        }

        private void AddVectorScaleRangesToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Ranges are written in list order, one VectorScaleRange element each.
            foreach (VectorScaleRange elem in this._VectorScaleRanges)
            {
                XmlElement el = doc.CreateElement(name, "");
                parent.AppendChild(el);
                elem.AddToDom(doc, el);
            }
        }

        private void CreateVectorScaleRange(System.Xml.XmlNode node)
        {
            // Needs the list to exist; each VectorScaleRange element becomes one new entry
            // appended at the end.
            this._VectorScaleRanges.Add(new VectorScaleRange(node));
        }

        public string ExtendedData1
        {
            get { return this._ExtendedData1; }
            set
            {
                this._ExtendedData1 = value;
                OnPropertyChanged("ExtendedData1");
            }
        }

        private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Written when required or non-empty; InnerXml parses the string as markup and throws
            // XmlException if it is not well-formed.
            if (this._ExtendedData1_Required || this._ExtendedData1 != "")
            {
                XmlElement el = doc.CreateElement(name, "");
                el.InnerXml = this._ExtendedData1;
                parent.AppendChild(el);
            }
        }

        private void CreateExtendedData1(XmlNode node)
        {
            // Keeps nested elements as markup text.
            this.ExtendedData1 = node.InnerXml;
        }
    }
}
