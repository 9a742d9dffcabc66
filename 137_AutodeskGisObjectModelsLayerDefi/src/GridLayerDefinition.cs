/*
 * Models a grid layer definition: the feature it draws, its geometry and filter text, a list of
 * scale ranges and raw extended data. The XmlNode constructor lets the base type read first, then
 * fills these members from matching child elements. Each GridScaleRange element is appended to the
 * GridScaleRanges collection, so a range list is built from repeated elements. AddToDom writes the
 * base content, then the fields in a fixed order with one GridScaleRange element per item. Clone
 * copies by writing to a fresh document and parsing back.
 */
using System.Xml;
using System.Windows;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class GridLayerDefinition : BaseLayerDefinition
    {
        #region Constructors
        
        public GridLayerDefinition()
        {
        }

        public GridLayerDefinition(XmlNode node)
            : base(node)
        {
            // Text fields keep the last matching element, while every GridScaleRange element adds
            // one more item.
            for (XmlNode ChildCurrent = node.FirstChild; ChildCurrent != null; ChildCurrent = ChildCurrent.NextSibling)
            {
                switch (ChildCurrent.Name)
                {
                    case "FeatureName":
                        CreateFeatureName(ChildCurrent);
                        break;
                    case "Geometry":
                        CreateGeometry(ChildCurrent);
                        break;
                    case "Filter":
                        CreateFilter(ChildCurrent);
                        break;
                    case "GridScaleRange":
                        CreateGridScaleRange(ChildCurrent);
                        break;
                    case "ExtendedData1":
                        CreateExtendedData1(ChildCurrent);
                        break;
                }
            }
        }
        #endregion

        #region Initialize Complex Members

        /// <summary>
        /// Sets an empty collection through the setter, so its CollectionChanged is hooked up.
        /// </summary>
        protected override void InitializeComplexMembers()
        {
            base.InitializeComplexMembers();
            this.GridScaleRanges = new GridScaleRangeCollection();
        }
        #endregion

        #region ModelEntity Interface

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            // Output order is fixed: base content, FeatureName, Geometry, Filter, every scale
            // range, then ExtendedData1.
            base.AddToDom(doc, node);
            AddFeatureNameToDom(doc, node, "FeatureName");
            AddGeometryToDom(doc, node, "Geometry");
            AddFilterToDom(doc, node, "Filter");
            AddGridScaleRangesToDom(doc, node, "GridScaleRange");
            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        public override LayerDefinitionObject Clone()
        {
            // The copy gets its own collection of GridScaleRange objects, each rebuilt from the
            // serialized XML.
            XmlDocument d = new XmlDocument();
            XmlElement node = d.CreateElement("GridLayerDefinition", "");
            d.AppendChild(node);

            this.AddToDom(d, node);

            return new GridLayerDefinition(node);
        }
        #endregion

        #region Properties

        /// <summary>
        /// Default compared against when deciding whether to write FeatureName; here the required
        /// flag overrides it.
        /// </summary>
        private string _FeatureName_Default = "";
        private string _FeatureName = "";
        public string FeatureName
        {
            get { return _FeatureName; }
            set
            {
                _FeatureName = value;
                OnPropertyChanged("FeatureName");
            }
        }
        private bool _FeatureName_Required = true;
        private void AddFeatureNameToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // FeatureName is required, so the element is written even when the value is empty;
            // InnerText escapes characters such as < and &.
            if (_FeatureName_Required || (_FeatureName != _FeatureName_Default))
            {
                XmlElement e = doc.CreateElement(name, "");
                e.InnerText = _FeatureName;
                parent.AppendChild(e);
            }
        }
        private void CreateFeatureName(XmlNode node)
        {
            this.FeatureName = node.InnerText;
        }

        private string _Geometry_Default = "";
        private string _Geometry = "";
        public string Geometry
        {
            get { return _Geometry; }
            set
            {
                _Geometry = value;
                OnPropertyChanged("Geometry");
            }
        }
        private bool _Geometry_Required = true;
        private void AddGeometryToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Geometry is also required and always written, even as an empty element.
            if (_Geometry_Required || (_Geometry != _Geometry_Default))
            {
                XmlElement e = doc.CreateElement(name, "");
                e.InnerText = _Geometry;
                parent.AppendChild(e);
            }
        }
        private void CreateGeometry(XmlNode node)
        {
            this.Geometry = node.InnerText;
        }

        /// <summary>
        /// Filter is optional: with the default "", an empty filter writes no element, while "x
        /// &gt; 1" writes one with the text escaped.
        /// </summary>
        private bool _Filter_Required = false;
        private string _Filter_Default = "";
        private string _Filter = "";
        public string Filter
        {
            get { return _Filter; }
            set
            {
                _Filter = value;
                OnPropertyChanged("Filter");
            }
        }
        private void AddFilterToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_Filter_Required || (_Filter != _Filter_Default))
            {
                XmlElement e = doc.CreateElement(name, "");
                e.InnerText = _Filter;
                parent.AppendChild(e);
            }
        }
        private void CreateFilter(XmlNode node)
        {
            this.Filter = node.InnerText;
        }

        private GridScaleRangeCollection _GridScaleRanges;
        public GridScaleRangeCollection GridScaleRanges
        {
            get { return _GridScaleRanges; }
            set
            {
                // Moves the CollectionChanged subscription from the old collection to the new one,
                // so only the current list reports adds and removes.
                if (_GridScaleRanges != null)
                {
                    _GridScaleRanges.CollectionChanged -= OnCollectionChanged;
                }

                _GridScaleRanges = value;
                OnPropertyChanged("GridScaleRange");

                if (_GridScaleRanges != null)
                {
                    _GridScaleRanges.CollectionChanged += OnCollectionChanged;
                }
            }
        }
        private void AddGridScaleRangesToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Each item gets its own GridScaleRange element in list order; an empty collection
            // writes none, and a null collection makes the foreach throw.
            foreach (GridScaleRange entity in _GridScaleRanges)
            {
                XmlElement e = doc.CreateElement(name, "");
                parent.AppendChild(e);

                entity.AddToDom(doc, e);
            }
        }
        private void CreateGridScaleRange(XmlNode node)
        {
            // Appends rather than replaces; it needs _GridScaleRanges to already hold a
            // collection, or Add throws NullReferenceException.
            _GridScaleRanges.Add(new GridScaleRange(node));
        }

        private bool _ExtendedData1_Required = false;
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
        private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Omitted when empty; otherwise set as InnerXml, so the text must parse as XML
            // content.
            if (_ExtendedData1_Required || _ExtendedData1 != "")
            {
                XmlElement e = doc.CreateElement(name, "");
                e.InnerXml = _ExtendedData1;
                parent.AppendChild(e);
            }
        }
        private void CreateExtendedData1(XmlNode node)
        {
            // Keeps the inner markup, nested elements included.
            this.ExtendedData1 = node.InnerXml;
        }
        #endregion
    }
}
