using System.Xml;
using System.Runtime;

using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Gis.ObjectModels.SymbolDefinition;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    /// <summary>
    /// 
    /// Fill for AreaStyle
    /// 
    /// </summary>
    public class Fill : LayerDefinitionObject
                       ,IModelObject
    {
        /// <summary>
        /// Default .ctor
        /// </summary>
        public Fill(): base ()
        {
        }

        /// <summary>
        /// Dom-based constructor
        /// </summary>
        public Fill(XmlNode node) : base (node)
        {
            // After the base has read the node, this loop takes the fill elements; unknown names
            // are ignored and a repeat overwrites.
            for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch (child.Name)
                {
                    case "FillPattern": CreateFillPattern(child); break;
                    case "ForegroundColor": CreateForegroundColor(child); break;
                    case "BackgroundColor": CreateBackgroundColor(child); break;
                    case "ExtendedData1": CreateExtendedData1(child); break;
                }
            }
        }
        
        /// <summary>
        /// Update the XML DOM with the current values for this object 
        /// and all its children. 
        /// Note that it adds this object element as a child of the 
        /// passed-in element.
        /// </summary>
        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            // FillPattern and both colours are always written because all three are required.
            AddFillPatternToDom(doc, node, "FillPattern");
            AddForegroundColorToDom(doc, node, "ForegroundColor");
            AddBackgroundColorToDom(doc, node, "BackgroundColor");
            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }


        /// <summary>
        /// Round-trips through XML, so the copy is independent of this Fill.
        /// </summary>
        public override LayerDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement xe = doc.CreateElement("Fill", "");
            doc.AppendChild(xe);
            AddToDom(doc, xe);
            return new Fill(xe);
        }

#region FillPattern Property

        /// <summary>
        /// FillPattern Property
        /// </summary>
        public string FillPattern
        {
            get
            {
                return _FillPattern;
            }

            set
            {
                _FillPattern = value;
                OnPropertyChanged("FillPattern");
            }
        }
        
        /// <summary>
        /// Add FillPattern Element to the provided DOM and under the 
        /// provided Parent using the provided name.
        /// </summary>
        private void AddFillPatternToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // if required or different than the default, then persist
            if (_FillPattern_Required || _FillPattern != _FillPattern_Default)
            {
                XmlElement xe = doc.CreateElement( name, "" );
                
                xe.InnerText = _FillPattern;

                parent.AppendChild(xe);
            }
        }
        private void CreateFillPattern(XmlNode node)
        {
            FillPattern = node.InnerText;

        }

        private bool _FillPattern_Required = true;
        /// <summary>
        /// Default pattern is "Solid"; the value is compared as an exact string.
        /// </summary>
        private string _FillPattern_Default = "Solid";

        private string _FillPattern = "Solid";
        #endregion

#region ForegroundColor Property

        /// <summary>
        /// ForegroundColor Property
        /// </summary>
        public string ForegroundColor
        {
            get
            {
                return _ForegroundColor;
            }

            set
            {
                _ForegroundColor = value;
                OnPropertyChanged("ForegroundColor");
            }
        }
        
        /// <summary>
        /// Add ForegroundColor Element to the provided DOM and under the 
        /// provided Parent using the provided name.
        /// </summary>
        private void AddForegroundColorToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // if required or different than the default, then persist
            if (_ForegroundColor_Required || _ForegroundColor != _ForegroundColor_Default)
            {
                XmlElement xe = doc.CreateElement( name, "" );
                
                xe.InnerText = _ForegroundColor;

                parent.AppendChild(xe);
            }
        }
        private void CreateForegroundColor(XmlNode node)
        {
            ForegroundColor = node.InnerText;

        }

        private bool _ForegroundColor_Required = true;
        /// <summary>
        /// The defaults are swapped compared with TextSymbol: here the foreground is "ffffffff" and
        /// the background "ff000000".
        /// </summary>
        private string _ForegroundColor_Default = "ffffffff";

        private string _ForegroundColor = "ffffffff";
        #endregion

#region BackgroundColor Property

        /// <summary>
        /// BackgroundColor Property
        /// </summary>
        public string BackgroundColor
        {
            get
            {
                return _BackgroundColor;
            }

            set
            {
                _BackgroundColor = value;
                OnPropertyChanged("BackgroundColor");
            }
        }
        
        /// <summary>
        /// Add BackgroundColor Element to the provided DOM and under the 
        /// provided Parent using the provided name.
        /// </summary>
        private void AddBackgroundColorToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // if required or different than the default, then persist
            if (_BackgroundColor_Required || _BackgroundColor != _BackgroundColor_Default)
            {
                XmlElement xe = doc.CreateElement( name, "" );
                
                xe.InnerText = _BackgroundColor;

                parent.AppendChild(xe);
            }
        }
        private void CreateBackgroundColor(XmlNode node)
        {
            BackgroundColor = node.InnerText;

        }

        private bool _BackgroundColor_Required = true;
        private string _BackgroundColor_Default = "ff000000";

        /// <summary>
        /// Required, so the background colour is written even when a solid pattern may not use it.
        /// </summary>
        private string _BackgroundColor = "ff000000";
        #endregion

#region ExtendedData1 Property

        /// <summary>
        /// ExtendedData1 Property
        /// </summary>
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
        
        /// <summary>
        /// Add ExtendedData1 Element to the provided DOM and under the 
        /// provided Parent using the provided name.
        /// </summary>
        private void AddExtendedData1ToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // if required or different than the default, then persist
            if (_ExtendedData1_Required || _ExtendedData1 != "")
            {
                XmlElement xe = doc.CreateElement( name, "" );
                
                // The value is set as markup, so text that does not parse as XML throws here.
                xe.InnerXml = _ExtendedData1;
                parent.AppendChild(xe);
            }
        }
        private void CreateExtendedData1(XmlNode node)
        {
            ExtendedData1 = node.InnerXml;

        }

        private bool _ExtendedData1_Required = false;
        private string _ExtendedData1 = "";
        #endregion
    }
}
