/*
 * Represents one watermark reference as a name, a resource identifier, a usage scope, optional
 * appearance and position overrides, and a block of extended XML, and converts it to and from XML.
 * The XML constructor dispatches on each child element's name and ignores the rest. AddToDom
 * writes the elements in a fixed order and leaves out optional parts that are null or at their
 * default. The two override objects are assigned through properties that move the ModelChanged
 * subscription to the new child. WatermarkCollection is an observable list of these objects.
 */
using System;
using System.Collections.ObjectModel;
using System.Xml;

namespace Autodesk.Gis.ObjectModels.WatermarkDefinition
{
    public class Watermark : WatermarkDefinitionObject
    {
        #region Public members

        public Watermark()
        {
        }

        public Watermark(XmlNode node)
            : base(node)
        {
            for (XmlNode childNode = node.FirstChild;
                 childNode != null;
                 childNode = childNode.NextSibling)
            {
                switch (childNode.Name)
                {
                    case "Name":
                        CreateName(childNode);
                        break;
                    case "ResourceId":
                        CreateResourceId(childNode);
                        break;
                    case "Usage":
                        CreateUsage(childNode);
                        break;
                    case "AppearanceOverride":
                        CreateAppearanceOverride(childNode);
                        break;
                    case "PositionOverride":
                        CreatePositionOverride(childNode);
                        break;
                    case "ExtendedData1":
                        CreateExtendedData1(childNode);
                        break;
                }
            }
        }

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            AddNameToDom(doc, node, "Name");
            AddResourceIdToDom(doc, node, "ResourceId");
            AddUsageToDom(doc, node, "Usage");
            AddAppearanceOverrideToDom(doc, node, "AppearanceOverride");
            AddPositionOverrideToDom(doc, node, "PositionOverride");
            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }
 
        public override WatermarkDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            // Rebuilding from XML gives the copy its own override objects, built by the
            // constructors rather than shared with this instance.
            XmlElement elem = doc.CreateElement("Watermark", "");

            doc.AppendChild(elem);
            AddToDom(doc, elem);

            return new Watermark(elem);
        }

        #region Name
        string _Name_Default = "";
        string _Name = "";
        /// <summary>
        /// Name and ResourceId are required, so both are always written, as empty elements when
        /// nothing was set.
        /// </summary>
        bool _Name_Required = true;

        public string Name
        {
            get
            {
                return _Name;
            }
            set
            {
                _Name = value;
                OnPropertyChanged("Name");
            }
        }

        void AddNameToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_Name_Required || _Name != _Name_Default)
            {
                XmlElement elem = doc.CreateElement(name, "");
                // The text goes in through InnerText, so a character such as "<" is escaped rather
                // than read as markup, unlike ExtendedData1.
                elem.InnerText = _Name;
                parent.AppendChild(elem);
            }
        }

        void CreateName(XmlNode node)
        {
            Name = node.InnerText;
        }
        #endregion

        #region ResourceId
        string _ResourceId_Default = "";
        string _ResourceId = "";
        bool _ResourceId_Required = true;

        public string ResourceId
        {
            get
            {
                return _ResourceId;
            }
            set
            {
                _ResourceId = value;
                OnPropertyChanged("ResourceId");
            }
        }

        void AddResourceIdToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_ResourceId_Required || _ResourceId != _ResourceId_Default)
            {
                XmlElement elem = doc.CreateElement(name, "");
                elem.InnerText = _ResourceId;
                parent.AppendChild(elem);
            }
        }

        void CreateResourceId(XmlNode node)
        {
            ResourceId = node.InnerText;
        }
        #endregion

        #region Usage
        /// <summary>
        /// Usage is optional with a default of All, so a value of All produces no element and a
        /// missing element reads back as All; only WMS or Viewer appear in the output.
        /// </summary>
        Usage _Usage_Default = Usage.All;
        Usage _Usage = Usage.All;
        bool _Usage_Required = false;

        public Usage Usage
        {
            get
            {
                return _Usage;
            }
            set
            {
                _Usage = value;
                OnPropertyChanged("Usage");
            }
        }

        void AddUsageToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_Usage_Required || _Usage != _Usage_Default)
            {
                XmlElement elem = doc.CreateElement(name, "");
                elem.InnerText = _Usage.ToString();
                parent.AppendChild(elem);
            }
        }

        void CreateUsage(XmlNode node)
        {
            // Enum.Parse is case-sensitive here, so "wms" throws ArgumentException while "WMS"
            // gives Usage.WMS.
            Usage = (Usage) Enum.Parse(_Usage.GetType(), node.InnerText);
        }
        #endregion

        #region AppearanceOverride
        WatermarkAppearance _AppearanceOverride;

        public WatermarkAppearance AppearanceOverride
        {
            get
            {
                return _AppearanceOverride;
            }
            set
            {
                // The old override is unhooked before it is replaced, so it stops forwarding
                // changes to this watermark; the new one is hooked after the property notice.
                if (_AppearanceOverride != null)
                {
                    _AppearanceOverride.ModelChanged -= OnChildModelChanged;
                }
                _AppearanceOverride = value;
                OnPropertyChanged("AppearanceOverride");
                if (_AppearanceOverride != null)
                {
                    _AppearanceOverride.ModelChanged += OnChildModelChanged;
                }
            }
        }

        void AddAppearanceOverrideToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // A null override writes nothing, and the field stays untouched when that output is
            // read back.
            if (_AppearanceOverride != null)
            {
                XmlElement elem = doc.CreateElement(name, "");
                parent.AppendChild(elem);
                _AppearanceOverride.AddToDom(doc, elem);
            }
        }
    
        void CreateAppearanceOverride(XmlNode node)
        {
            AppearanceOverride = new WatermarkAppearance(node);
        }
        #endregion

        #region PositionOverride
        PositionOverride _PositionOverride;

        public PositionOverride PositionOverride
        {
            get
            {
                return _PositionOverride;
            }
            set
            {
                if (_PositionOverride != null)
                {
                    _PositionOverride.ModelChanged -= OnChildModelChanged;
                }
                _PositionOverride = value;
                OnPropertyChanged("PositionOverride");
                if (_PositionOverride != null)
                {
                    _PositionOverride.ModelChanged += OnChildModelChanged;
                }
            }
        }

        void AddPositionOverrideToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_PositionOverride != null)
            {
                XmlElement elem = doc.CreateElement(name, "");
                parent.AppendChild(elem);
                _PositionOverride.AddToDom(doc, elem);
            }
        }
    
        void CreatePositionOverride(XmlNode node)
        {
            PositionOverride = new PositionOverride(node);
        }
        #endregion

        #region ExtendedData1
        /// <summary>
        /// This holds raw markup rather than text: it is read from InnerXml and written back
        /// through InnerXml, so child elements survive the round trip without being escaped.
        /// </summary>
        string _ExtendedData1 = "";
        bool _ExtendedData1_Required = false;

        public string ExtendedData1
        {
            get
            {
                return _ExtendedData1;
            }
            set
            {
                _ExtendedData1 = value;
                OnPropertyChanged("ExtendedData1");
            }
        }

        void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // There is no default field here; because required is false, the element is written
            // only when the string is non-empty.
            if (_ExtendedData1_Required || _ExtendedData1 != "")
            {
                XmlElement elem = doc.CreateElement(name, "");
                // Assigning InnerXml parses the string as an XML fragment, so text that is not
                // well-formed throws XmlException while the document is being built.
                elem.InnerXml = _ExtendedData1;
                parent.AppendChild(elem);
            }
        }

        void CreateExtendedData1(XmlNode node)
        {
            ExtendedData1 = node.InnerXml;
        }
        #endregion

        #endregion
    }

    /// <summary>
    /// ObservableCollection raises CollectionChanged on add, remove and replace, so bound views can
    /// follow changes to the list of watermarks.
    /// </summary>
    public class WatermarkCollection : ObservableCollection<Watermark>
    {
        public WatermarkCollection()
        {
        }
    }
}
