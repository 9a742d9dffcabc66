/*
 * Defines the unit and alignment enumerations used for watermark placement, and a vertical
 * placement made of an offset, a unit and an alignment. The XML constructor reads the Offset, Unit
 * and Alignment child elements, and AddToDom writes them back in that order. All three are marked
 * required, so each is always written. Clone round-trips the object through a new document to
 * produce an independent copy.
 */
using System;
using System.Globalization;
using System.Xml;

namespace Autodesk.Gis.ObjectModels.WatermarkDefinition
{
    public enum Unit
    {
        Inches,

        Centimeters,

        Millimeters,

        Pixels,

        Points
    }

    public enum WatermarkVerticalAlignment
    {
        Top,

        Center,

        Bottom
    }

    public enum WatermarkHorizontalAlignment
    {
        Left,

        Center,

        Right
    }

    public class VerticalPosition : WatermarkDefinitionObject
    {
        #region Public members

        public VerticalPosition()
        {
        }

        public VerticalPosition(XmlNode node)
            : base(node)
        {
            for (XmlNode childNode = node.FirstChild;
                 childNode != null;
                 childNode = childNode.NextSibling)
            {
                switch (childNode.Name)
                {
                    case "Offset":
                        CreateOffset(childNode);
                        break;
                    case "Unit":
                        CreateUnit(childNode);
                        break;
                    case "Alignment":
                        CreateAlignment(childNode);
                        break;
                }
            }
        }

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            AddOffsetToDom(doc, node, "Offset");
            AddUnitToDom(doc, node, "Unit");
            AddAlignmentToDom(doc, node, "Alignment");
        }
 
        public override WatermarkDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement elem = doc.CreateElement("VerticalPosition", "");

            doc.AppendChild(elem);
            AddToDom(doc, elem);

            return new VerticalPosition(elem);
        }

        #region Offset
        /// <summary>
        /// The offset defaults to 0, the unit to Points and the alignment to Center; an element
        /// missing from the XML leaves that default in place.
        /// </summary>
        double _Offset_Default = 0;
        double _Offset = 0;
        bool _Offset_Required = true;

        public double Offset
        {
            get
            {
                return _Offset;
            }
            set
            {
                _Offset = value;
                OnPropertyChanged("Offset");
            }
        }

        void AddOffsetToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_Offset_Required || _Offset != _Offset_Default)
            {
                XmlElement elem = doc.CreateElement(name, "");
                // Invariant formatting writes a value such as "-2.5" with a dot whatever the
                // current culture, which matches the invariant parse in CreateOffset.
                elem.InnerText = _Offset.ToString(NumberFormatInfo.InvariantInfo);
                parent.AppendChild(elem);
            }
        }

        void CreateOffset(XmlNode node)
        {
            Offset = double.Parse(node.InnerText, NumberFormatInfo.InvariantInfo);
        }
        #endregion

        #region Unit
        /// <summary>
        /// Because required is true, even the default Points is written, so a reader always finds a
        /// Unit element.
        /// </summary>
        Unit _Unit_Default = Unit.Points;
        Unit _Unit = Unit.Points;
        bool _Unit_Required = true;

        public Unit Unit
        {
            get
            {
                return _Unit;
            }
            set
            {
                _Unit = value;
                OnPropertyChanged("Unit");
            }
        }

        void AddUnitToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_Unit_Required || _Unit != _Unit_Default)
            {
                XmlElement elem = doc.CreateElement(name, "");
                // An enum's ToString gives the member name, such as "Points", which is the text
                // CreateUnit expects.
                elem.InnerText = _Unit.ToString();
                parent.AppendChild(elem);
            }
        }

        void CreateUnit(XmlNode node)
        {
            // Enum.Parse matches member names case-sensitively, so "points" or an unknown name
            // throws ArgumentException; a numeric string such as "2" is also accepted and maps to
            // Millimeters.
            Unit = (Unit) Enum.Parse(_Unit.GetType(), node.InnerText);
        }
        #endregion

        #region Alignment
        WatermarkVerticalAlignment _Alignment_Default = WatermarkVerticalAlignment.Center;
        WatermarkVerticalAlignment _Alignment = WatermarkVerticalAlignment.Center;
        bool _Alignment_Required = true;

        public WatermarkVerticalAlignment Alignment
        {
            get
            {
                return _Alignment;
            }
            set
            {
                _Alignment = value;
                OnPropertyChanged("Alignment");
            }
        }

        void AddAlignmentToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_Alignment_Required || _Alignment != _Alignment_Default)
            {
                XmlElement elem = doc.CreateElement(name, "");
                elem.InnerText = _Alignment.ToString();
                parent.AppendChild(elem);
            }
        }

        void CreateAlignment(XmlNode node)
        {
            // This parses the same way as Unit, so "Top", "Center" and "Bottom" are the accepted
            // names; any other name throws.
            Alignment = (WatermarkVerticalAlignment) Enum.Parse(_Alignment.GetType(), node.InnerText);
        }
        #endregion

        #endregion
    }
}
