/*
 * Line rule that extends Rule with an ordered list of Stroke entries and an ExtendedData1 markup
 * fragment. Reading lets Rule handle the node first, then walks the direct children and turns
 * every LineSymbolization2D element into a Stroke appended to the list. Writing calls Rule's
 * AddToDom first, then writes one LineSymbolization2D element per stroke in list order, then
 * ExtendedData1 if it is not empty. LineRuleCollection is a plain observable list of rules with no
 * added behavior.
 */
using System.Xml;
using System.Collections.ObjectModel;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class LineRule : Rule
    {
        public LineRule() { }

        public LineRule(XmlNode node) : base(node) 
        {
            for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch(child.Name)
                {
                    case "LineSymbolization2D":
                        CreateLineSymbolization2D(child);
                        break;
                    case "ExtendedData1":
                        CreateExtendedData1(child);
                        break;
                }
            }
        }

        /// <summary>
        /// Provides the empty stroke list that CreateLineSymbolization2D appends to; the base
        /// override is called first.
        /// </summary>
        protected override void InitializeComplexMembers()
        {
            base.InitializeComplexMembers();
            LineSymbolization2Ds = new StrokeCollection();
        }

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            base.AddToDom(doc, node);
            AddLineSymbolization2DsToDom(doc, node, "LineSymbolization2D");
            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        /// <summary>
        /// Copies through XML, so the strokes are rebuilt from their serialized form as new Stroke
        /// objects rather than shared with this rule.
        /// </summary>
        public override LayerDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement node = doc.CreateElement("LineRule", "");
            doc.AppendChild(node);
            this.AddToDom(doc, node);
            return new LineRule(node);
        }

        private StrokeCollection _LineSymbolization2Ds;
        public StrokeCollection LineSymbolization2Ds
        {
            get { return _LineSymbolization2Ds; }
            // Moves the CollectionChanged handler from the old stroke list to the new one, so
            // edits to the list in use reach OnCollectionChanged.
            set 
            {
                if (_LineSymbolization2Ds != null) 
                    _LineSymbolization2Ds.CollectionChanged -= new System.Collections.Specialized.NotifyCollectionChangedEventHandler(OnCollectionChanged);
                _LineSymbolization2Ds = value; 
                OnPropertyChanged("LineSymbolization2D"); 
                if (_LineSymbolization2Ds != null) 
                    _LineSymbolization2Ds.CollectionChanged += new System.Collections.Specialized.NotifyCollectionChangedEventHandler(OnCollectionChanged);
            }
        }

        /// <summary>
        /// Writes one element per stroke: a rule with three strokes writes three
        /// LineSymbolization2D elements, and an empty list writes none.
        /// </summary>
        private void AddLineSymbolization2DsToDom(XmlDocument doc, XmlElement parent, string name)
        {
            foreach (Stroke item in this._LineSymbolization2Ds)
            {
                XmlElement node = doc.CreateElement(name, "");
                parent.AppendChild(node);
                item.AddToDom(doc, node);
            }
        }

        /// <summary>
        /// Appends and never replaces, so repeated elements accumulate in document order.
        /// </summary>
        private void CreateLineSymbolization2D(XmlNode node)
        {
            _LineSymbolization2Ds.Add(new Stroke(node));
        }
        private string _ExtendedData1_Default = "";

        private string _ExtendedData1 = "";
        public string ExtendedData1
        {
            get { return _ExtendedData1; }
            set { _ExtendedData1 = value; OnPropertyChanged("ExtendedData1"); }
        }

        /// <summary>
        /// Markup is stored through InnerXml, which keeps nested elements; an empty string writes
        /// nothing.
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

    public class LineRuleCollection : ObservableCollection<LineRule>
    {
    }
}
