/*
 * A grid combo-box editing control turns the chosen string into an ISO 19139 XML fragment for the
 * node assigned to EditingNode. BuildCustomEditingValue reads the node's descriptor type and, for
 * code list, enumeration or Boolean, builds an element named after the node's schema element that
 * wraps one typed child carrying the value. Any other type yields a null EditValue with only the
 * display text. EditingNode must be set before BuildCustomEditingValue runs, because it
 * dereferences the node without a check.
 */
using System;
using System.Xml;
using Autodesk.Map.Metadata.Common;
using Autodesk.Map.Metadata.Common.UI;
using Autodesk.Map.Metadata.Common.Xml;

namespace Autodesk.Map.Metadata.ISO19139.Custom
{
    public class ISO19139ComboBoxEditingControl : DataGridViewCustomComboBoxEditingControl
    {
        #region member variables

        private MetadataPropertyTreeNode _metadataNode = null;

        private System.ComponentModel.IContainer components = null;
        #endregion

        #region member method
        /// <summary>
        /// constructor
        /// </summary>
        public ISO19139ComboBoxEditingControl()
        {
            InitializeComponent();
        }
        /// <summary>
        /// EditingNode
        /// </summary>
        public MetadataPropertyTreeNode EditingNode
        {
            get
            {
                return _metadataNode;
            }
            set
            {
                _metadataNode = value;
            }
        }
        /// <summary>
        /// BuildCustomEditingValue
        /// </summary>
        /// <param name="sValue"></param>
        /// <returns></returns>
        protected override DataGridViewCustomEditingValue BuildCustomEditingValue(string sValue)
        {
            // Each call uses a new XmlDocument, so the returned element belongs to a fresh
            // document.
            XmlDocument editingDocument = new XmlDocument();

            XmlElement editValue = null;

            string schemaType = _metadataNode.Descriptor.Type;

            // The match is case-insensitive against the enum member's name.
            if (String.Compare(schemaType,
                ISO19139ElementType.ISO19139_CodeList.ToString(),
                true) == 0)
            {
                //build Codelist editvalue
                editValue = XmlService.CreateElement(
                editingDocument,
                            _metadataNode.NodeSchemaElement.QualifiedName);

                // The child name drops "_PropertyType" from the property type's name, so
                // "MD_ScopeCode_PropertyType" gives an "MD_ScopeCode" child in the same namespace.
                string expectedNodeType = _metadataNode.NodeSchemaElement.ElementSchemaType.QualifiedName.Name.Replace("_PropertyType", String.Empty);
                string expectedNodeNS = _metadataNode.NodeSchemaElement.ElementSchemaType.QualifiedName.Namespace;

                XmlElement typeNode = XmlService.CreateElement(editingDocument,
                    new XmlQualifiedName(expectedNodeType, expectedNodeNS));
                XmlAttribute codeList = editingDocument.CreateAttribute("codeList");
                // The child name is used as the fragment, for example
                // "./resources/codeList.xml#MD_ScopeCode"; both attributes are created without a
                // namespace.
                codeList.Value = "./resources/codeList.xml#" + expectedNodeType;
                typeNode.Attributes.Append(codeList);
                XmlAttribute codeListValue = editingDocument.CreateAttribute("codeListValue");
                codeListValue.Value = sValue;
                typeNode.Attributes.Append(codeListValue);

                // The value appears both as codeListValue and as the element text.
                typeNode.InnerText = sValue;

                editValue.AppendChild(typeNode);
            }
            else if (String.Compare(schemaType,
                        ISO19139ElementType.ISO19139_Enumeration.ToString(),
                        true) == 0)
            {
                //build Enumeration editvalue
                editValue = XmlService.CreateElement(
                editingDocument,
                            _metadataNode.NodeSchemaElement.QualifiedName);

                // Naming works as for code lists, but no attributes are added.
                string expectedNodeType = _metadataNode.NodeSchemaElement.ElementSchemaType.QualifiedName.Name.Replace("_PropertyType", String.Empty);
                string expectedNodeNS = _metadataNode.NodeSchemaElement.ElementSchemaType.QualifiedName.Namespace;

                // Create node
                XmlElement typeNode = XmlService.CreateElement(editingDocument,
                    new XmlQualifiedName(expectedNodeType, expectedNodeNS));

                typeNode.InnerText = sValue;
                editValue.AppendChild(typeNode);
            }
            else if (String.Compare(schemaType,
                        ISO19139ElementType.ISO19139_Boolean.ToString(),
                        true) == 0)
            {
                //build Boolean editvalue
                editValue = XmlService.CreateElement(
                editingDocument,
                            _metadataNode.NodeSchemaElement.QualifiedName);

                // Create node
                XmlElement typeNode = XmlService.CreateElement(editingDocument,
                    new XmlQualifiedName("Boolean", "http://www.isotc211.org/2005/gco"));

                typeNode.InnerText = sValue;
                editValue.AppendChild(typeNode);
            }

            DataGridViewCustomEditingValue returnValue =
                new DataGridViewCustomEditingValue();

            // The display text is the raw selected string whichever branch ran.
            returnValue.DisplayValue = sValue;
            returnValue.EditValue = editValue;

            return returnValue;
        }
        #endregion

        #region designer members
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Only creates the component container and sets font-based scaling; there are no child
        /// controls.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        }
        #endregion
    }
}
