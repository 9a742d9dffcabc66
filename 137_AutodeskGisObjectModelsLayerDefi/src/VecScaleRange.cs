/*
 * Scale range that also carries an ordered, mixed list of feature type styles. ScaleRange's
 * constructor reads the bounds from the node. This constructor then makes a second pass over the
 * same children, building an AreaTypeStyle, LineTypeStyle, PointTypeStyle or CompositeTypeStyle
 * for each matching element and appending it to FeatureTypeStyles. AddToDom writes the bounds
 * first and then one element per style. It picks each element name from the style's runtime type,
 * so the mixed list reads back as the same kinds in the same order.
 */
using System;
using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class VecScaleRange : ScaleRange
    {
        public VecScaleRange() { }

        public VecScaleRange(XmlNode node) : base(node) 
        {
            for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch(child.Name)
                {
                    case "AreaTypeStyle":
                        CreateAreaTypeStyle(child);
                        break;
                    case "LineTypeStyle":
                        CreateLineTypeStyle(child);
                        break;
                    case "PointTypeStyle":
                        CreatePointTypeStyle(child);
                        break;
                    case "CompositeTypeStyle":
                        CreateCompositeTypeStyle(child);
                        break;
                }
            }
        }

        /// <summary>
        /// Supplies the empty style list that the Create methods append to; the base override runs
        /// first.
        /// </summary>
        protected override void InitializeComplexMembers()
        {
            base.InitializeComplexMembers();
            FeatureTypeStyles = new FeatureTypeStyleCollection();
        }

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            base.AddToDom(doc, node);
            AddFeatureTypeStylesToDom(doc, node);
        }

        public override LayerDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement node = doc.CreateElement("VecScaleRange", "");
            doc.AppendChild(node);
            this.AddToDom(doc, node);
            return new VecScaleRange(node);
        }

        private FeatureTypeStyleCollection _FeatureTypeStyles;
        public FeatureTypeStyleCollection FeatureTypeStyles
        {
            get { return _FeatureTypeStyles; }
            // Moves the CollectionChanged subscription to the new list, so edits to the list in
            // use reach OnCollectionChanged.
            set 
            {
                if (_FeatureTypeStyles != null) 
                    _FeatureTypeStyles.CollectionChanged -= new System.Collections.Specialized.NotifyCollectionChangedEventHandler(OnCollectionChanged);
                _FeatureTypeStyles = value; 
                OnPropertyChanged("FeatureTypeStyle"); 
                if (_FeatureTypeStyles != null) 
                    _FeatureTypeStyles.CollectionChanged += new System.Collections.Specialized.NotifyCollectionChangedEventHandler(OnCollectionChanged);
            }
        }

        /// <summary>
        /// Unlike the other writers, this takes no element name, because each item decides its own.
        /// </summary>
        private void AddFeatureTypeStylesToDom(XmlDocument doc, XmlElement parent)
        {
            foreach (FeatureTypeStyle item in this._FeatureTypeStyles)
            {
                // Takes the text after the last period of item.ToString(). For a type-name string
                // such as "Autodesk.Gis.ObjectModels.LayerDefinition.PointTypeStyle" that gives
                // "PointTypeStyle", which the switch maps to the element of the same name.
                string itemName = item.ToString();
                itemName = itemName.Substring(itemName.LastIndexOf(".") + 1);
                string nodeName = "";
                switch(itemName)
                {
                    case "AreaTypeStyle":
                        nodeName = "AreaTypeStyle";
                        break;
                    case "LineTypeStyle":
                        nodeName = "LineTypeStyle";
                        break;
                    case "PointTypeStyle":
                        nodeName = "PointTypeStyle";
                        break;
                    case "CompositeTypeStyle":
                        nodeName = "CompositeTypeStyle";
                        break;
                }
                XmlElement node = doc.CreateElement(nodeName, "");
                parent.AppendChild(node);
                item.AddToDom(doc, node);
            }
        }

        /// <summary>
        /// Each style element becomes a new object appended in document order, so styles of
        /// different kinds keep their interleaving.
        /// </summary>
        private void CreateAreaTypeStyle(XmlNode node)
        {
            _FeatureTypeStyles.Add(new AreaTypeStyle(node));
        }

        private void CreateLineTypeStyle(XmlNode node)
        {
            _FeatureTypeStyles.Add(new LineTypeStyle(node));
        }

        private void CreatePointTypeStyle(XmlNode node)
        {
            _FeatureTypeStyles.Add(new PointTypeStyle(node));
        }

        private void CreateCompositeTypeStyle(XmlNode node)
        {
            _FeatureTypeStyles.Add(new CompositeTypeStyle(node));
        }
    }
}
