using System;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using System.Xml;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    public class ElevationSettings : LayerDefinitionObject
    {

        public ElevationSettings()
        {

        }

        /// <summary>
        /// Repeated elements overwrite earlier values; the last one wins.
        /// </summary>
        public ElevationSettings(XmlNode node) : base(node)
        {
            // load child nodes
            for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch (child.Name)
                {
                    case "ZOffset":
                        CreateZOffset(child);
                        break;
                    case "ZExtrusion":
                        CreateZExtrusion(child);
                        break;
                    case "ZOffsetType":
                        CreateZOffsetType(child);
                        break;
                    case "Unit":
                        CreateUnit(child);
                        break;
                    case "ExtendedData1":
                        CreateExtendedData1(child);
                        break;
                }
            }
        }

        /// <summary>
        /// ZOffset and ZExtrusion are kept as strings and written only when non-empty, so an
        /// expression or a number both pass through unchanged.
        /// </summary>
        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            AddZOffsetToDom(doc, node, "ZOffset");
            AddZExtrusionToDom(doc, node, "ZExtrusion");
            AddZOffsetTypeToDom(doc, node, "ZOffsetType");
            AddUnitToDom(doc, node, "Unit");
            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        /// <summary>
        /// Makes a copy of this object.
        /// </summary>
        /// <returns>The copied object.</returns>
        public override LayerDefinitionObject Clone()
        {
            XmlDocument tempDoc = new XmlDocument();
            XmlElement tempNode = tempDoc.CreateElement("ElevationSettings", "");
            tempDoc.AppendChild(tempNode);
            this.AddToDom(tempDoc, tempNode);
            return new ElevationSettings(tempNode);
        }

        #region ZOffset - Required (property)

        // indicates whether this optional member is required
        private bool _ZOffset_Required = false;
        // the default value (or null if there is none defined in the schema)
        private string _ZOffset_Default = "";
        // the actual value
        private string _ZOffset = "";

        /// <summary>
        /// Gets or sets an instance of an ZOffset.
        /// </summary>
        public string ZOffset
        {
            get { return _ZOffset; }
            set
            {
                _ZOffset = value;
                OnPropertyChanged("ZOffset");
            }
        }

        // outputs the XML for this member
        private void AddZOffsetToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // add element only if there is a non-default or required value
            if (_ZOffset_Required || _ZOffset != _ZOffset_Default)
            {
                XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _ZOffset;
                parent.AppendChild(node);
            }
        }

        // creates a new instance from the specified node
        private void CreateZOffset(XmlNode node)
        {
            this.ZOffset = node.InnerText;
        }

        #endregion

        #region ZExtrusion - Required (property)

        // indicates whether this optional member is required
        private bool _ZExtrusion_Required = false;
        // the default value (or null if there is none defined in the schema)
        private string _ZExtrusion_Default = "";
        // the actual value
        private string _ZExtrusion = "";

        /// <summary>
        /// Gets or sets an instance of an ZExtrusion.
        /// </summary>
        public string ZExtrusion
        {
            get { return _ZExtrusion; }
            set
            {
                _ZExtrusion = value;
                OnPropertyChanged("ZExtrusion");
            }
        }

        // outputs the XML for this member
        private void AddZExtrusionToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // add element only if there is a non-default or required value
            if (_ZExtrusion_Required || _ZExtrusion != _ZExtrusion_Default)
            {
                XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _ZExtrusion;
                parent.AppendChild(node);
            }
        }

        // creates a new instance from the specified node
        private void CreateZExtrusion(XmlNode node)
        {
            this.ZExtrusion = node.InnerText;
        }

        #endregion

        #region ZOffsetType - Required (property)

        // indicates whether this optional member is required
        private bool _ZOffsetType_Required = false;
        // the default value (or null if there is none defined in the schema)
        private ElevationType _ZOffsetType_Default = default(ElevationType);
        // the actual value
        private ElevationType _ZOffsetType = default(ElevationType);

        /// <summary>
        /// Gets or sets an instance of an ZOffsetType.
        /// </summary>
        public ElevationType ZOffsetType
        {
            get { return _ZOffsetType; }
            set
            {
                _ZOffsetType = value;
                OnPropertyChanged("ZOffsetType");
            }
        }

        // outputs the XML for this member
        private void AddZOffsetTypeToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // add element only if there is a non-default or required value
            if (_ZOffsetType_Required || _ZOffsetType != _ZOffsetType_Default)
            {
                XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _ZOffsetType.ToString();
                parent.AppendChild(node);
            }
        }

        // creates a new instance from the specified node
        private void CreateZOffsetType(XmlNode node)
        {
            // Enum.Parse is case-sensitive here and throws ArgumentException for a name that
            // ElevationType does not define; this depends on ToString producing the member names
            // used in the file.
            this.ZOffsetType = (ElevationType) Enum.Parse(_ZOffsetType.GetType(), node.InnerText);
        }

        #endregion

        #region Unit - Required (property)

        // indicates whether this optional member is required
        private bool _Unit_Required = false;
        // the default value (or null if there is none defined in the schema)
        private LengthUnit _Unit_Default = LengthUnit.Centimeters;
        // the actual value
        private LengthUnit _Unit = LengthUnit.Centimeters;

        /// <summary>
        /// Gets or sets an instance of an Unit.
        /// </summary>
        public LengthUnit Unit
        {
            get { return _Unit; }
            set
            {
                _Unit = value;
                OnPropertyChanged("Unit");
            }
        }

        // outputs the XML for this member
        private void AddUnitToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // add element only if there is a non-default or required value
            if (_Unit_Required || _Unit != _Unit_Default)
            {
                XmlElement node = doc.CreateElement(name, "");
                node.InnerText = _Unit.ToString();
                parent.AppendChild(node);
            }
        }

        // creates a new instance from the specified node
        private void CreateUnit(XmlNode node)
        {
            this.Unit = (LengthUnit)Enum.Parse(_Unit.GetType(), node.InnerText);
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
