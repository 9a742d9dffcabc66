using System;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using System.Xml;
using System.Collections.Specialized;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class CompositeTypeStyle : FeatureTypeStyle
    {

        public CompositeTypeStyle()
        {

        }

        /// <summary>
        /// The base constructor reads the inherited members first; this loop reads only the
        /// elements added here and skips the rest.
        /// </summary>
        public CompositeTypeStyle(XmlNode node) : base(node)
        {
            // load child nodes
            for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch (child.Name)
                {
                    case "CompositeRule":
                        CreateCompositeRule(child);
                        break;
                    case "ShowInLegend":
                        CreateShowInLegend(child);
                        break;
                    case "ExtendedData1":
                        CreateExtendedData1(child);
                        break;
                }
            }
        }

        protected override void InitializeComplexMembers()
        {
            base.InitializeComplexMembers();
            CompositeRules = new CompositeRuleCollection();
        }

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            // Base members are written first, so the inherited elements come before the composite
            // rules in the output.
            base.AddToDom (doc, node);
            AddCompositeRulesToDom(doc, node, "CompositeRule");
            AddShowInLegendToDom(doc, node, "ShowInLegend");
            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        /// <summary>
        /// Makes a copy of this object.
        /// </summary>
        /// <returns>The copied object.</returns>
        public override LayerDefinitionObject Clone()
        {
            XmlDocument tempDoc = new XmlDocument();
            XmlElement tempNode = tempDoc.CreateElement("CompositeTypeStyle", "");
            tempDoc.AppendChild(tempNode);
            this.AddToDom(tempDoc, tempNode);
            return new CompositeTypeStyle(tempNode);
        }

        #region CompositeRule - Required (property)

        // the actual value
        private CompositeRuleCollection _CompositeRules;

        /// <summary>
        /// Gets or sets an instance of an CompositeRule.
        /// </summary>
        public CompositeRuleCollection CompositeRules
        {
            get { return _CompositeRules; }
            set
            {

                if (_CompositeRules != null)
                {
                    _CompositeRules.CollectionChanged -= new NotifyCollectionChangedEventHandler(OnCollectionChanged);
                }

                _CompositeRules = value;
                // The notification name is the element name "CompositeRule", not the property
                // name.
                OnPropertyChanged("CompositeRule");

                if (_CompositeRules != null)
                {
                    _CompositeRules.CollectionChanged += new NotifyCollectionChangedEventHandler(OnCollectionChanged);
                }
            }
        }


        // outputs the XML for this collection
        private void AddCompositeRulesToDom(XmlDocument doc, XmlElement parent, string name)
        {
            foreach (CompositeRule childCompositeRule in _CompositeRules)
            {
                XmlElement node = doc.CreateElement(name, "");
                parent.AppendChild(node);
                childCompositeRule.AddToDom(doc, node);
            }
        }

        // creates a new instance from the specified node
        private void CreateCompositeRule(XmlNode node)
        {
            _CompositeRules.Add(new CompositeRule(node));
        }

        #endregion

        #region ShowInLegend - Required (property)

        // indicates whether this optional member is required
        private bool _ShowInLegend_Required = false;
        // the default value (or null if there is none defined in the schema)
        private bool _ShowInLegend_Default = true;
        // the actual value
        private bool _ShowInLegend = true;

        /// <summary>
        /// Gets or sets an instance of an ShowInLegend.
        /// </summary>
        public bool ShowInLegend
        {
            get { return _ShowInLegend; }
            set
            {
                _ShowInLegend = value;
                OnPropertyChanged("ShowInLegend");
            }
        }

        // outputs the XML for this member
        private void AddShowInLegendToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // add element only if there is a non-default or required value
            if (_ShowInLegend_Required || _ShowInLegend != _ShowInLegend_Default)
            {
                XmlElement node = doc.CreateElement(name, "");
                // bool.ToString gives "True"/"False"; it is lower-cased to the XML boolean form,
                // which bool.Parse also accepts on read.
                node.InnerText = _ShowInLegend.ToString().ToLower();
                parent.AppendChild(node);
            }
        }

        // creates a new instance from the specified node
        private void CreateShowInLegend(XmlNode node)
        {
            // bool.Parse accepts only "true" or "false", ignoring case and surrounding white
            // space; the XML forms "1" and "0" throw FormatException.
            this.ShowInLegend = bool.Parse(node.InnerText);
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
                node.InnerXml = _ExtendedData1;
                parent.AppendChild(node);
            }
        }

        // creates a new instance from the specified node
        private void CreateExtendedData1(XmlNode node)
        {
            this.ExtendedData1 = node.InnerXml;
        }

        #endregion

    }
}
