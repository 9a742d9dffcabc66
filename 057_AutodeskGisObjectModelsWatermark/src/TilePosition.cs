/*
 * Extends a watermark position with a tile size and nested horizontal and vertical placements, and
 * moves these to and from XML. The XML constructor lets the base type read its part of the node,
 * then picks out the four known child elements and ignores any others. AddToDom calls the base
 * first, then appends the tile width, tile height, horizontal and vertical elements in that order.
 * Nested placements are assigned through their properties, which also manage the ModelChanged
 * subscriptions. Clone writes the object into a new document and parses it back.
 */
using System.Globalization;
using System.Xml;

namespace Autodesk.Gis.ObjectModels.WatermarkDefinition
{
    public class TilePosition : Position
    {
        #region Public members

        public TilePosition()
        {
        }

        public TilePosition(XmlNode node)
            : base(node)
        {
            for (XmlNode childNode = node.FirstChild;
                 childNode != null;
                 childNode = childNode.NextSibling)
            {
                switch (childNode.Name)
                {
                    // A repeated element simply overwrites the earlier value, so the last
                    // occurrence wins.
                    case "TileWidth":
                        CreateTileWidth(childNode);
                        break;
                    case "TileHeight":
                        CreateTileHeight(childNode);
                        break;
                    case "HorizontalPosition":
                        CreateHorizontalPosition(childNode);
                        break;
                    case "VerticalPosition":
                        CreateVerticalPosition(childNode);
                        break;
                }
            }
        }

        protected override void InitializeComplexMembers()
        {
            // The default placements go through the property setters, so they are subscribed to in
            // the same way as children loaded from XML.
            base.InitializeComplexMembers();
            
            HorizontalPosition = new HorizontalPosition();
            VerticalPosition = new VerticalPosition();
        }

        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            base.AddToDom(doc, node);
            AddTileWidthToDom(doc, node, "TileWidth");
            AddTileHeightToDom(doc, node, "TileHeight");
            AddHorizontalPositionToDom(doc, node, "HorizontalPosition");
            AddVerticalPositionToDom(doc, node, "VerticalPosition");
        }
 
        public override WatermarkDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement elem = doc.CreateElement("TilePosition", "");

            doc.AppendChild(elem);
            AddToDom(doc, elem);

            return new TilePosition(elem);
        }

        #region TileWidth
        /// <summary>
        /// Width and height both start at 150 and are marked required, so their elements are always
        /// written, even when the values are unchanged.
        /// </summary>
        double _TileWidth_Default = 150;
        double _TileWidth = 150;
        bool _TileWidth_Required = true;

        public double TileWidth
        {
            get
            {
                return _TileWidth;
            }
            set
            {
                _TileWidth = value;
                OnPropertyChanged("TileWidth");
            }
        }

        void AddTileWidthToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // The element is written when it is required, or otherwise only when the value differs
            // from the default; because required is set, a width of 150 still yields
            // <TileWidth>150</TileWidth>.
            if (_TileWidth_Required || _TileWidth != _TileWidth_Default)
            {
                XmlElement elem = doc.CreateElement(name, "");
                // Invariant formatting keeps the decimal separator as "." in any culture, so 12.5
                // is written as "12.5" and parses back the same way in CreateTileWidth.
                elem.InnerText = _TileWidth.ToString(NumberFormatInfo.InvariantInfo);
                parent.AppendChild(elem);
            }
        }

        void CreateTileWidth(XmlNode node)
        {
            // Text that is not a number in invariant format makes double.Parse throw, and the
            // exception propagates out of the XML constructor.
            TileWidth = double.Parse(node.InnerText, NumberFormatInfo.InvariantInfo);
        }
        #endregion

        #region TileHeight
        double _TileHeight_Default = 150;
        double _TileHeight = 150;
        bool _TileHeight_Required = true;

        public double TileHeight
        {
            get
            {
                return _TileHeight;
            }
            set
            {
                _TileHeight = value;
                OnPropertyChanged("TileHeight");
            }
        }

        void AddTileHeightToDom(XmlDocument doc, XmlElement parent, string name)
        {
            if (_TileHeight_Required || _TileHeight != _TileHeight_Default)
            {
                XmlElement elem = doc.CreateElement(name, "");
                elem.InnerText = _TileHeight.ToString(NumberFormatInfo.InvariantInfo);
                parent.AppendChild(elem);
            }
        }

        void CreateTileHeight(XmlNode node)
        {
            TileHeight = double.Parse(node.InnerText, NumberFormatInfo.InvariantInfo);
        }
        #endregion

        #region HorizontalPosition
        HorizontalPosition _HorizontalPosition;

        public HorizontalPosition HorizontalPosition
        {
            get
            {
                return _HorizontalPosition;
            }
            set
            {
                // The old child is unhooked before it is replaced, so it stops forwarding changes;
                // assigning null leaves nothing subscribed.
                if (_HorizontalPosition != null)
                {
                    _HorizontalPosition.ModelChanged -= OnChildModelChanged;
                }
                _HorizontalPosition = value;
                OnPropertyChanged("HorizontalPosition");
                if (_HorizontalPosition != null)
                {
                    _HorizontalPosition.ModelChanged += OnChildModelChanged;
                }
            }
        }

        void AddHorizontalPositionToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // A null placement writes no element at all, so reading the output back never calls
            // CreateHorizontalPosition.
            if (_HorizontalPosition != null)
            {
                XmlElement elem = doc.CreateElement(name, "");
                parent.AppendChild(elem);
                _HorizontalPosition.AddToDom(doc, elem);
            }
        }
    
        void CreateHorizontalPosition(XmlNode node)
        {
            HorizontalPosition = new HorizontalPosition(node);
        }
        #endregion

        #region VerticalPosition
        VerticalPosition _VerticalPosition;

        public VerticalPosition VerticalPosition
        {
            get
            {
                return _VerticalPosition;
            }
            set
            {
                if (_VerticalPosition != null)
                {
                    _VerticalPosition.ModelChanged -= OnChildModelChanged;
                }
                _VerticalPosition = value;
                OnPropertyChanged("VerticalPosition");
                if (_VerticalPosition != null)
                {
                    _VerticalPosition.ModelChanged += OnChildModelChanged;
                }
            }
        }

        void AddVerticalPositionToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // This follows the same omission rule as the horizontal placement.
            if (_VerticalPosition != null)
            {
                XmlElement elem = doc.CreateElement(name, "");
                parent.AppendChild(elem);
                _VerticalPosition.AddToDom(doc, elem);
            }
        }
    
        void CreateVerticalPosition(XmlNode node)
        {
            VerticalPosition = new VerticalPosition(node);
        }
        #endregion

        #endregion
    }
}
