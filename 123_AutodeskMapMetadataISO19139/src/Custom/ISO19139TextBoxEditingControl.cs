/*
 * Grid text-box editing control that turns typed text into an ISO 19139 property element. For
 * CharacterString, Decimal and Integer descriptor types, it builds the node's own element wrapping
 * a gco child that holds the text. EditingNode must be set before BuildCustomEditingValue runs,
 * because the descriptor type and the element's qualified name come from it.
 */
using System;
using System.Xml;
using Autodesk.Map.Metadata.Common;
using Autodesk.Map.Metadata.Common.Xml;
using Autodesk.Map.Metadata.Common.UI;

namespace Autodesk.Map.Metadata.ISO19139.Custom
{
    public class ISO19139TextBoxEditingControl : DataGridViewCustomTextBoxEditingControl
    {
        #region Private Members

        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Node being edited, supplied through EditingNode.
        /// </summary>
        private MetadataPropertyTreeNode _metadataNode;
        
        #endregion

        #region Constructor

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components!= null))
                components.Dispose();

            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        }
        #endregion
        public ISO19139TextBoxEditingControl()
        {
            // This call is required by the designer.
            InitializeComponent();
        }

        #endregion

        #region Properties
        public MetadataPropertyTreeNode EditingNode
        {
            get { return _metadataNode; }
            set { _metadataNode = value; }
        }
        #endregion
        
        #region Override Methods

        /// <summary>
        /// Type names are compared case-insensitively with the enum member names. For a
        /// CharacterString node and the text "abc", the result holds the node's element containing
        /// gco:CharacterString "abc", with display value "abc". Any other type leaves EditValue
        /// null, while DisplayValue still holds the text.
        /// </summary>
        protected override DataGridViewCustomEditingValue BuildCustomEditingValue(string sValue)
        {
            XmlDocument doc = new XmlDocument();
            XmlElement element = null;
            string typename = this.EditingNode.Descriptor.Type;

            if (string.Compare(typename, ISO19139ElementType.ISO19139_CharacterString.ToString(), true) == 0)
            {
                element = XmlService.CreateElement(doc, _metadataNode.NodeSchemaElement.QualifiedName);
                XmlElement charstring = XmlService.CreateElement(doc, new XmlQualifiedName("CharacterString", "http://www.isotc211.org/2005/gco"));
                charstring.InnerText = sValue;
                element.AppendChild(charstring);
            }
            else if (string.Compare(typename, ISO19139ElementType.ISO19139_Decimal.ToString(), true) == 0)
            {
                element = XmlService.CreateElement(doc, _metadataNode.NodeSchemaElement.QualifiedName);
                XmlElement decimalstring = XmlService.CreateElement(doc, new XmlQualifiedName("Decimal", "http://www.isotc211.org/2005/gco"));
                decimalstring.InnerText = sValue;
                element.AppendChild(decimalstring);
            }
            else if (string.Compare(typename, ISO19139ElementType.ISO19139_Integer.ToString(), true) == 0)
            {
                element = XmlService.CreateElement(doc, _metadataNode.NodeSchemaElement.QualifiedName);
                XmlElement intstring = XmlService.CreateElement(doc, new XmlQualifiedName("Integer", "http://www.isotc211.org/2005/gco"));
                intstring.InnerText = sValue;
                element.AppendChild(intstring);
            }
            // The typed text is always kept as the display value, whether or not an element was
            // built.
            DataGridViewCustomEditingValue retVal = new DataGridViewCustomEditingValue();
            retVal.DisplayValue = sValue;
            retVal.EditValue = element;

            return retVal;
        }
        #endregion
    }
}
