/*
 * Defines a line feature style holding an ordered list of line rules, a show-in-legend flag and a
 * raw XML extension block. The node constructor reads LineRule, ShowInLegend and ExtendedData1
 * children and appends each LineRule to the rule list in document order. AddToDom writes the base
 * content, then those elements in that same order. LineRules must already hold a collection before
 * parsing; InitializeComplexMembers assigns an empty one. Clone copies the style through an XML
 * round trip.
 */
using System;
using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class LineTypeStyle : FeatureTypeStyle
    {
        /// <summary>
        /// The event wiring for this list lives in the LineRules setter.
        /// </summary>
        private LineRuleCollection _LineRules;

        private bool _ShowInLegend_Default = true;
        private bool _ShowInLegend = true;
        private bool _ShowInLegend_Required;

        private string _ExtendedData1 = "";
        private bool _ExtendedData1_Required;

        public LineTypeStyle()
        {
        }

        public LineTypeStyle(XmlNode node)
            : base(node)
        {
            // Each LineRule element adds one rule, while other repeated elements keep their last
            // value.
            XmlNode child = node.FirstChild;
            while (child != null)
            {
                switch (child.Name)
                {
                    case "LineRule":
                        this.CreateLineRule(child);
                        break;

                    case "ShowInLegend":
                        this.CreateShowInLegend(child);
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

            // Assigned through the property so the new list's CollectionChanged is hooked to
            // OnCollectionChanged.
            this.LineRules = new LineRuleCollection();
        }

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            base.AddToDom(doc, node);

            this.AddLineRulesToDom(doc, node, "LineRule");

            this.AddShowInLegendToDom(doc, node, "ShowInLegend");

            this.AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        public override LayerDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement el = doc.CreateElement("LineTypeStyle", "");
            doc.AppendChild(el);
            this.AddToDom(doc, el);
            return new LineTypeStyle(el);
        }

        public LineRuleCollection LineRules
        {
            get { return this._LineRules; }
            // Unsubscribes from the old list before replacing it, so a discarded list no longer
            // reaches OnCollectionChanged. The change notice uses "LineRule", the XML element
            // name, not the property name, so listeners must match that string.
            set
            {
                if (this._LineRules != null)
                {
                    this._LineRules.CollectionChanged -= this.OnCollectionChanged;
                }
                this._LineRules = value;
                OnPropertyChanged("LineRule");
                if (this._LineRules != null)
                {
                    this._LineRules.CollectionChanged += this.OnCollectionChanged;
                }
            }
        }

        private void AddLineRulesToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Each rule gets its own LineRule element, so three rules yield three sibling elements
            // and an empty list writes none. A null list makes the foreach throw.
            foreach (LineRule elem in this._LineRules)
            {
                XmlElement el = doc.CreateElement(name, "");
                parent.AppendChild(el);
                elem.AddToDom(doc, el);
            }
        }

        private void CreateLineRule(System.Xml.XmlNode node)
        {
            // Needs _LineRules to be non-null; otherwise Add throws NullReferenceException.
            this._LineRules.Add(new LineRule(node));
        }

        public bool ShowInLegend
        {
            get { return this._ShowInLegend; }
            set
            {
                this._ShowInLegend = value;
                OnPropertyChanged("ShowInLegend");
            }
        }

        private void AddShowInLegendToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // Only false is written by default, since true is the default; a missing element
            // leaves the flag true on reading.
            if (this._ShowInLegend_Required || this._ShowInLegend != this._ShowInLegend_Default)
            {
                XmlElement el = doc.CreateElement(name, "");
                // bool.ToString gives "True" or "False"; lowering it gives "true" or "false".
                el.InnerText = this._ShowInLegend.ToString().ToLower();
                parent.AppendChild(el);
            }
        }

        private void CreateShowInLegend(System.Xml.XmlNode node)
        {
            // bool.Parse ignores case and surrounding whitespace but throws FormatException on
            // values such as "1".
            this.ShowInLegend = bool.Parse(node.InnerText);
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
            // Written when required or non-empty; InnerXml keeps embedded markup and throws
            // XmlException on malformed text.
            if (this._ExtendedData1_Required || this._ExtendedData1 != "")
            {
                XmlElement el = doc.CreateElement(name, "");
                el.InnerXml = this._ExtendedData1;
                parent.AppendChild(el);
            }
        }

        private void CreateExtendedData1(XmlNode node)
        {
            // Reads the children as markup text so nested elements are kept.
            this.ExtendedData1 = node.InnerXml;
        }
    }
}
