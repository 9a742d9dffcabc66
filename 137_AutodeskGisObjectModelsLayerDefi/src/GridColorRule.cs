using System;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    /// <summary>
    /// Represents a grid color rule.
    /// </summary>
    public class GridColorRule : LayerDefinitionObject
    {

        public GridColorRule()
        {

        }

        /// <summary>
        /// Repeated Label or Color elements replace the earlier instance; the setter detaches the
        /// handler from the instance it replaces.
        /// </summary>
        public GridColorRule(XmlNode node) : base(node)
        {
            // load child nodes
            for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch (child.Name)
                {
                    case "LegendLabel":
                        CreateLegendLabel(child);
                        break;
                    case "Filter":
                        CreateFilter(child);
                        break;
                    case "Label":
                        CreateLabel(child);
                        break;
                    case "Color":
                        CreateColor(child);
                        break;
                    case "ExtendedData1":
                        CreateExtendedData1(child);
                        break;
                }
            }
        }

        /// <summary>
        /// A fresh rule always has a Color; Label stays null and is written only once it is
        /// assigned.
        /// </summary>
        protected override void InitializeComplexMembers()
        {
            base.InitializeComplexMembers();
            Color = new GridColor();
        }

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            AddLegendLabelToDom(doc, node, "LegendLabel");
            AddFilterToDom(doc, node, "Filter");
            AddLabelToDom(doc, node, "Label");
            AddColorToDom(doc, node, "Color");
            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        /// <summary>
        /// Makes a copy of this object.
        /// </summary>
        /// <returns>The copied object.</returns>
        public override LayerDefinitionObject Clone()
        {
            XmlDocument tempDoc = new XmlDocument();
            XmlElement tempNode = tempDoc.CreateElement("GridColorRule", "");
            tempDoc.AppendChild(tempNode);
            this.AddToDom(tempDoc, tempNode);
            return new GridColorRule(tempNode);
        }

        #region LegendLabel - Required (property)

        // indicates whether this optional member is required
        private bool _LegendLabel_Required = true;
        // the default value (or null if there is none defined in the schema)
        private string _LegendLabel_Default = "";
        // the actual value
        private string _LegendLabel = "";

        /// <summary>
        /// Gets or sets an instance of an LegendLabel.
        /// </summary>
        public string LegendLabel
        {
            get { return _LegendLabel; }
            set
            {
                _LegendLabel = value;
                OnPropertyChanged("LegendLabel");
            }
        }

        // outputs the XML for this member
        private void AddLegendLabelToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // add element only if there is a non-default or required value
            if (_LegendLabel_Required || _LegendLabel != _LegendLabel_Default)
            {
                XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _LegendLabel;
                parent.AppendChild(node);
            }
        }

        // creates a new instance from the specified node
        private void CreateLegendLabel(XmlNode node)
        {
            this.LegendLabel = node.InnerText;
        }

        #endregion

        #region Filter - Required (property)

        // indicates whether this optional member is required
        private bool _Filter_Required = false;
        // the default value (or null if there is none defined in the schema)
        private string _Filter_Default = "";
        // the actual value
        private string _Filter = "";

        /// <summary>
        /// Gets or sets an instance of an Filter.
        /// </summary>
        public string Filter
        {
            get { return _Filter; }
            set
            {
                _Filter = value;
                OnPropertyChanged("Filter");
            }
        }

        // outputs the XML for this member
        private void AddFilterToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // add element only if there is a non-default or required value
            if (_Filter_Required || _Filter != _Filter_Default)
            {
                XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _Filter;
                parent.AppendChild(node);
            }
        }

        // creates a new instance from the specified node
        private void CreateFilter(XmlNode node)
        {
            this.Filter = node.InnerText;
        }

        #endregion

        #region Label - Required (property)

        // the actual value
        private TextSymbol _Label;

        /// <summary>
        /// Gets or sets an instance of an Label.
        /// </summary>
        public TextSymbol Label
        {
            get { return _Label; }
            set
            {

                // The handler is moved from the old child to the new one, so edits inside the
                // current Label bubble up as a change of this rule and a replaced Label no longer
                // reports through it.
                if (_Label != null)
                {
                    _Label.ModelChanged -= new EventHandler(OnChildModelChanged);
                }
                _Label = value;
                OnPropertyChanged("Label");
                if (_Label != null)
                {
                    _Label.ModelChanged += new EventHandler(OnChildModelChanged);
                }
            }
        }


        // outputs the XML for this member
        private void AddLabelToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // add element only if there is a non-default or required value
            if (_Label != null)
            {
                // The element is added to the parent before the child fills it, so the child's
                // content ends up nested inside this Label element.
                XmlElement node = doc.CreateElement(name, "");
                parent.AppendChild(node);
                _Label.AddToDom(doc, node);
            }
        }

        // creates a new instance from the specified node
        private void CreateLabel(XmlNode node)
        {
            this.Label = new TextSymbol(node);
        }

        #endregion

        #region Color - Required (property)

        // the actual value
        private GridColor _Color;

        /// <summary>
        /// Gets or sets an instance of an Color.
        /// </summary>
        public GridColor Color
        {
            get { return _Color; }
            set
            {

                if (_Color != null)
                {
                    _Color.ModelChanged -= new EventHandler(OnChildModelChanged);
                }
                _Color = value;
                OnPropertyChanged("Color");
                if (_Color != null)
                {
                    _Color.ModelChanged += new EventHandler(OnChildModelChanged);
                }
            }
        }


        // outputs the XML for this member
        private void AddColorToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // add element only if there is a non-default or required value
            if (_Color != null)
            {
                XmlElement node = doc.CreateElement(name, "");
                parent.AppendChild(node);
                _Color.AddToDom(doc, node);
            }
        }

        // creates a new instance from the specified node
        private void CreateColor(XmlNode node)
        {
            this.Color = new GridColor(node);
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
