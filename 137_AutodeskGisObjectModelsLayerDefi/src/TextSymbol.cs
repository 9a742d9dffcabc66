using System;
using System.Xml;
using System.Runtime;

using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Gis.ObjectModels.SymbolDefinition;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    /// <summary>
    /// 
    /// TextSymbol class for LayerDefinition
    /// 
    /// Inherits necessary properties from Symbol.
    /// 
    ///
    /// </summary>
    public class TextSymbol : Symbol
                             ,IModelObject
    {
        #region Constructors

        /// <summary>
        /// Default .ctor
        /// </summary>
        public TextSymbol(): base ()
        {
        }

        /// <summary>
        /// Dom-based constructor
        /// </summary>
        public TextSymbol(XmlNode node) : base (node)
        {
            // Reads the child elements in document order after the base Symbol has read its own;
            // an element seen twice ends with the last value, and unknown element names are
            // skipped.
            for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch (child.Name)
                {
                    // Each Create call goes through the public setter, so loading a node raises
                    // one property change notification per element found.
                    case "Text": CreateText(child); break;
                    case "FontName": CreateFontName(child); break;
                    case "ForegroundColor": CreateForegroundColor(child); break;
                    case "BackgroundColor": CreateBackgroundColor(child); break;
                    case "BackgroundStyle": CreateBackgroundStyle(child); break;
                    case "HorizontalAlignment": CreateHorizontalAlignment(child); break;
                    case "VerticalAlignment": CreateVerticalAlignment(child); break;
                    case "Bold": CreateBold(child); break;
                    case "Italic": CreateItalic(child); break;
                    case "Underlined": CreateUnderlined(child); break;
                    case "AdvancedPlacement": CreateAdvancedPlacement(child); break;
                    case "ExtendedData1": CreateExtendedData1(child); break;
                }
            }
        }
        
        #endregion

#region Model synchronization

        /// <summary>
        /// Update the XML DOM with the current values for this object 
        /// and all its children. 
        /// Note that it adds this object element as a child of the 
        /// passed-in element.
        /// </summary>
        public override void AddToDom(XmlDocument doc, XmlElement node)
        {
            // The base Symbol elements are written first, so they come before the text elements
            // inside the same parent element.
            base.AddToDom(doc, node);
            
            // The write order here sets the child element order in the output, and it follows the
            // order the constructor accepts; the constructor itself reads any order.
            AddTextToDom(doc, node, "Text");
            AddFontNameToDom(doc, node, "FontName");
            AddForegroundColorToDom(doc, node, "ForegroundColor");
            AddBackgroundColorToDom(doc, node, "BackgroundColor");
            AddBackgroundStyleToDom(doc, node, "BackgroundStyle");
            AddHorizontalAlignmentToDom(doc, node, "HorizontalAlignment");
            AddVerticalAlignmentToDom(doc, node, "VerticalAlignment");
            AddBoldToDom(doc, node, "Bold");
            AddItalicToDom(doc, node, "Italic");
            AddUnderlinedToDom(doc, node, "Underlined");
            AddAdvancedPlacementToDom(doc, node, "AdvancedPlacement");
            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }

        /// <summary>
        /// Cloning round-trips through a fresh XML document, so the copy shares no child objects
        /// with this one, and a value that AddToDom omits comes back as its field default.
        /// </summary>
        public override LayerDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            // The element name only labels the scratch document; the constructor reads child
            // elements, not this name.
            XmlElement xe = doc.CreateElement("TextSymbol", "");
            doc.AppendChild(xe);
            AddToDom(doc, xe);
            return new TextSymbol(xe);
        }

#endregion

#region Text Property

        /// <summary>
        /// Text Property
        /// </summary>
        public string Text
        {
            get
            {
                return _Text;
            }

            set
            {
                _Text = value;
                OnPropertyChanged("Text");
            }
        }
        
        /// <summary>
        /// Add Text Element to the provided DOM and under the 
        /// provided Parent using the provided name.
        /// </summary>
        private void AddTextToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // if required or different than the default, then persist
            if (_Text_Required || _Text != _Text_Default)
            {
                XmlElement xe = doc.CreateElement( name, "" );
                
                // Text is always written, even when empty, because _Text_Required is true.
                xe.InnerText = _Text;

                parent.AppendChild(xe);
            }
        }
        private void CreateText(XmlNode node)
        {
            Text = node.InnerText;

        }

        private bool _Text_Required = true;
        private string _Text_Default = "";

        private string _Text = "";
        #endregion

#region FontName Property

        /// <summary>
        /// FontName Property
        /// </summary>
        public string FontName
        {
            get
            {
                return _FontName;
            }

            set
            {
                _FontName = value;
                OnPropertyChanged("FontName");
            }
        }
        
        /// <summary>
        /// Add FontName Element to the provided DOM and under the 
        /// provided Parent using the provided name.
        /// </summary>
        private void AddFontNameToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // if required or different than the default, then persist
            if (_FontName_Required || _FontName != _FontName_Default)
            {
                XmlElement xe = doc.CreateElement( name, "" );
                
                // FontName is required, so it is written even when it still holds the default
                // "Arial".
                xe.InnerText = _FontName;

                parent.AppendChild(xe);
            }
        }
        private void CreateFontName(XmlNode node)
        {
            FontName = node.InnerText;

        }

        private bool _FontName_Required = true;
        private string _FontName_Default = "Arial";

        private string _FontName = "Arial";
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
                
                // Colours stay as raw strings; no format check happens on read or write.
                xe.InnerText = _ForegroundColor;

                parent.AppendChild(xe);
            }
        }
        private void CreateForegroundColor(XmlNode node)
        {
            ForegroundColor = node.InnerText;

        }

        private bool _ForegroundColor_Required = true;
        private string _ForegroundColor_Default = "ff000000";

        private string _ForegroundColor = "ff000000";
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
        private string _BackgroundColor_Default = "ffffffff";

        private string _BackgroundColor = "ffffffff";
        #endregion

#region BackgroundStyle Property

        /// <summary>
        /// BackgroundStyle Property
        /// </summary>
        public BackgroundStyle BackgroundStyle
        {
            get
            {
                return _BackgroundStyle;
            }

            set
            {
                _BackgroundStyle = value;
                OnPropertyChanged("BackgroundStyle");
            }
        }
        
        /// <summary>
        /// Add BackgroundStyle Element to the provided DOM and under the 
        /// provided Parent using the provided name.
        /// </summary>
        private void AddBackgroundStyleToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // if required or different than the default, then persist
            if (_BackgroundStyle_Required || _BackgroundStyle != _BackgroundStyle_Default)
            {
                XmlElement xe = doc.CreateElement( name, "" );
                
                // The enum member name is written, so renaming a BackgroundStyle member changes
                // the XML that is produced and that Enum.Parse will accept.
                xe.InnerText = this._BackgroundStyle.ToString();

                parent.AppendChild(xe);
            }
        }
        private void CreateBackgroundStyle(XmlNode node)
        {
            // Enum.Parse throws on text that names no BackgroundStyle member, which aborts the
            // whole constructor; matching is case-sensitive.
            this.BackgroundStyle = (BackgroundStyle)Enum.Parse(this._BackgroundStyle.GetType(), node.InnerText);
        }

        private bool _BackgroundStyle_Required = true;
        private BackgroundStyle _BackgroundStyle_Default = Autodesk.Gis.ObjectModels.LayerDefinition.BackgroundStyle.Ghosted;

        private BackgroundStyle _BackgroundStyle = Autodesk.Gis.ObjectModels.LayerDefinition.BackgroundStyle.Ghosted;
        #endregion

#region HorizontalAlignment Property

        /// <summary>
        /// HorizontalAlignment Property
        /// </summary>
        public string HorizontalAlignment
        {
            get
            {
                return _HorizontalAlignment;
            }

            set
            {
                _HorizontalAlignment = value;
                OnPropertyChanged("HorizontalAlignment");
            }
        }
        
        /// <summary>
        /// Add HorizontalAlignment Element to the provided DOM and under the 
        /// provided Parent using the provided name.
        /// </summary>
        private void AddHorizontalAlignmentToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // if required or different than the default, then persist
            if (_HorizontalAlignment_Required || _HorizontalAlignment != _HorizontalAlignment_Default)
            {
                XmlElement xe = doc.CreateElement( name, "" );
                
                xe.InnerText = _HorizontalAlignment;

                parent.AppendChild(xe);
            }
        }
        private void CreateHorizontalAlignment(XmlNode node)
        {
            HorizontalAlignment = node.InnerText;

        }

        /// <summary>
        /// Not required, so the element is left out whenever the value equals the default.
        /// </summary>
        private bool _HorizontalAlignment_Required = false;
        /// <summary>
        /// The default includes the single quotes, so a value of Center without the quotes is not
        /// equal to it and is written out.
        /// </summary>
        private string _HorizontalAlignment_Default = "'Center'";

        private string _HorizontalAlignment = "'Center'";
        #endregion

#region VerticalAlignment Property

        /// <summary>
        /// VerticalAlignment Property
        /// </summary>
        public string VerticalAlignment
        {
            get
            {
                return _VerticalAlignment;
            }

            set
            {
                _VerticalAlignment = value;
                OnPropertyChanged("VerticalAlignment");
            }
        }
        
        /// <summary>
        /// Add VerticalAlignment Element to the provided DOM and under the 
        /// provided Parent using the provided name.
        /// </summary>
        private void AddVerticalAlignmentToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // if required or different than the default, then persist
            if (_VerticalAlignment_Required || _VerticalAlignment != _VerticalAlignment_Default)
            {
                XmlElement xe = doc.CreateElement( name, "" );
                
                xe.InnerText = _VerticalAlignment;

                parent.AppendChild(xe);
            }
        }
        private void CreateVerticalAlignment(XmlNode node)
        {
            VerticalAlignment = node.InnerText;

        }

        private bool _VerticalAlignment_Required = false;
        /// <summary>
        /// As with the horizontal default, the quotes belong to the value being compared.
        /// </summary>
        private string _VerticalAlignment_Default = "'Baseline'";

        private string _VerticalAlignment = "'Baseline'";
        #endregion

#region Bold Property

        /// <summary>
        /// Bold Property
        /// </summary>
        public string Bold
        {
            get
            {
                return _Bold;
            }

            set
            {
                _Bold = value;
                OnPropertyChanged("Bold");
            }
        }
        
        /// <summary>
        /// Add Bold Element to the provided DOM and under the 
        /// provided Parent using the provided name.
        /// </summary>
        private void AddBoldToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // if required or different than the default, then persist
            if (_Bold_Required || _Bold != _Bold_Default)
            {
                XmlElement xe = doc.CreateElement( name, "" );
                
                xe.InnerText = _Bold;

                parent.AppendChild(xe);
            }
        }
        private void CreateBold(XmlNode node)
        {
            Bold = node.InnerText;

        }

        /// <summary>
        /// Bold, Italic and Underlined are kept as strings, so "False" or "0" differ from the
        /// default "false" and are written.
        /// </summary>
        private bool _Bold_Required = false;
        private string _Bold_Default = "false";

        private string _Bold = "false";
        #endregion

#region Italic Property

        /// <summary>
        /// Italic Property
        /// </summary>
        public string Italic
        {
            get
            {
                return _Italic;
            }

            set
            {
                _Italic = value;
                OnPropertyChanged("Italic");
            }
        }
        
        /// <summary>
        /// Add Italic Element to the provided DOM and under the 
        /// provided Parent using the provided name.
        /// </summary>
        private void AddItalicToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // if required or different than the default, then persist
            if (_Italic_Required || _Italic != _Italic_Default)
            {
                XmlElement xe = doc.CreateElement( name, "" );
                
                xe.InnerText = _Italic;

                parent.AppendChild(xe);
            }
        }
        private void CreateItalic(XmlNode node)
        {
            Italic = node.InnerText;

        }

        private bool _Italic_Required = false;
        private string _Italic_Default = "false";

        private string _Italic = "false";
        #endregion

#region Underlined Property

        /// <summary>
        /// Underlined Property
        /// </summary>
        public string Underlined
        {
            get
            {
                return _Underlined;
            }

            set
            {
                _Underlined = value;
                OnPropertyChanged("Underlined");
            }
        }
        
        /// <summary>
        /// Add Underlined Element to the provided DOM and under the 
        /// provided Parent using the provided name.
        /// </summary>
        private void AddUnderlinedToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // if required or different than the default, then persist
            if (_Underlined_Required || _Underlined != _Underlined_Default)
            {
                XmlElement xe = doc.CreateElement( name, "" );
                
                xe.InnerText = _Underlined;

                parent.AppendChild(xe);
            }
        }
        private void CreateUnderlined(XmlNode node)
        {
            Underlined = node.InnerText;

        }

        private bool _Underlined_Required = false;
        private string _Underlined_Default = "false";

        private string _Underlined = "false";
        #endregion

#region AdvancedPlacement Property

        /// <summary>
        /// AdvancedPlacement Property
        /// </summary>
        public AdvancedPlacement AdvancedPlacement
        {
            get
            {
                return _AdvancedPlacement;
            }

            // The old child's handler is removed before the swap, so a replaced child no longer
            // raises this object's change events; setting the same instance again still ends with
            // one subscription.
            set
            {
                // Unhook event handler from old child, if any
                if (_AdvancedPlacement != null)
                    _AdvancedPlacement.ModelChanged -= 
                         new EventHandler(OnChildModelChanged);
                _AdvancedPlacement = value;
                // The change is reported before the new child is hooked up, so a listener reacting
                // to it sees no child events wired yet.
                OnPropertyChanged("AdvancedPlacement");
                if (_AdvancedPlacement != null)
                    _AdvancedPlacement.ModelChanged +=
                         new EventHandler(OnChildModelChanged);
            }
        }
        
        /// <summary>
        /// Add AdvancedPlacement Element to the provided DOM and under the 
        /// provided Parent using the provided name.
        /// </summary>
        private void AddAdvancedPlacementToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // A null child writes no element at all; there is no default to compare against.
            if (_AdvancedPlacement != null)
            {
                XmlElement xe = doc.CreateElement( name, "" );
                // The element is appended before the child fills it, so the child writes into a
                // node that is already in the tree.
                parent.AppendChild(xe);
                _AdvancedPlacement.AddToDom(doc, xe);
            }
        }
        private void CreateAdvancedPlacement(XmlNode node)
        {
            AdvancedPlacement = new AdvancedPlacement(node);

        }

        private AdvancedPlacement _AdvancedPlacement;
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
                
                // Stored as InnerXml, not text, so the value must be well-formed XML markup;
                // markup that does not parse throws here.
                xe.InnerXml = _ExtendedData1;

                parent.AppendChild(xe);
            }
        }
        private void CreateExtendedData1(XmlNode node)
        {
            // InnerXml keeps any nested elements verbatim so they survive a round trip without
            // being interpreted.
            ExtendedData1 = node.InnerXml;

        }

        private bool _ExtendedData1_Required = false;
        private string _ExtendedData1 = "";
        #endregion
    }
}
