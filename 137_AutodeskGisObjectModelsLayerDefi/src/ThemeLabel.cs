using System.Xml;
using System.ComponentModel;
using System.Runtime;

using Autodesk.Gis.ObjectModels.LayerDefinition;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
    /// <summary>
    /// A theme label holding a description and a category format, both always written, plus
    /// optional extended data.
    /// </summary>
    public class ThemeLabel : LayerDefinitionObject
                             ,IModelObject
    {
        /// <summary>
        /// Default .ctor
        /// </summary>
        public ThemeLabel(): base ()
        {
        }

        /// <summary>
        /// Dom-based constructor
        /// </summary>
        public ThemeLabel(XmlNode node) : base (node)
        {
            // The base class has already read the node; child elements are read here in document
            // order, and the last copy of a repeated element wins.
            for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
            {
                switch (child.Name)
                {
                    case "Description": CreateDescription(child); break;
                    case "CategoryFormat": CreateCategoryFormat(child); break;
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
            // No base call here, so only these three elements are produced for a ThemeLabel.
            AddDescriptionToDom(doc, node, "Description");
            AddCategoryFormatToDom(doc, node, "CategoryFormat");
            AddExtendedData1ToDom(doc, node, "ExtendedData1");
        }


        /// <summary>
        /// A deep copy made by writing to a scratch document and reading it back.
        /// </summary>
        public override LayerDefinitionObject Clone()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement xe = doc.CreateElement("ThemeLabel", "");
            doc.AppendChild(xe);
            AddToDom(doc, xe);
            return new ThemeLabel(xe);
        }

#region Description Property

        /// <summary>
        /// Description Property
        /// </summary>
        public string Description
        {
            get
            {
                return _Description;
            }

            set
            {
                _Description = value;
                OnPropertyChanged("Description");
            }
        }
        
        /// <summary>
        /// Add Description Element to the provided DOM and under the 
        /// provided Parent using the provided name.
        /// </summary>
        private void AddDescriptionToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // if required or different than the default, then persist
            if (_Description_Required || _Description != _Description_Default)
            {
                XmlElement xe = doc.CreateElement( name, "" );
                
                // Required, so an empty Description is still written as an empty element.
                xe.InnerText = _Description;

                parent.AppendChild(xe);
            }
        }
        private void CreateDescription(XmlNode node)
        {
            Description = node.InnerText;
        }

        private bool _Description_Required = true;
        private string _Description_Default = "";

        private string _Description = "";
        #endregion

#region CategoryFormat Property

        /// <summary>
        /// CategoryFormat Property
        /// </summary>
        public string CategoryFormat
        {
            get
            {
                return _CategoryFormat;
            }

            set
            {
                _CategoryFormat = value;
                OnPropertyChanged("CategoryFormat");
            }
        }
        
        /// <summary>
        /// Add CategoryFormat Element to the provided DOM and under the 
        /// provided Parent using the provided name.
        /// </summary>
        private void AddCategoryFormatToDom(XmlDocument doc, XmlElement parent, string name)
        {
            // if required or different than the default, then persist
            if (_CategoryFormat_Required || _CategoryFormat != _CategoryFormat_Default)
            {
                XmlElement xe = doc.CreateElement( name, "" );
                
                // Required as well; the format string is stored verbatim and never checked.
                xe.InnerText = _CategoryFormat;

                parent.AppendChild(xe);
            }
        }
        private void CreateCategoryFormat(XmlNode node)
        {
            CategoryFormat = node.InnerText;
        }

        private bool _CategoryFormat_Required = true;
        private string _CategoryFormat_Default = "";

        private string _CategoryFormat = "";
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
                
                // InnerXml, so the stored string has to be valid markup when it is written.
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
