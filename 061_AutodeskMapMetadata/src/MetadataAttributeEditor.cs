/*
 * Edits the XML attributes of one metadata element in a property tree that holds a single group
 * node. The constructor adds one child per schema attribute, taking its value from the element's
 * current attribute or from the schema default. Save creates the element if it is missing, clears
 * all of its attributes and appends one attribute for each non-empty value. Closing by any route
 * other than Save checks IsChanged and asks the user. Answering No keeps the form open.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Serialization;
using Autodesk.Map.Metadata.Common;
using Autodesk.Map.Metadata.Common.UI;
using Autodesk.Gis.Map.ToolUtils;

namespace Autodesk.Map.Metadata
{
    public partial class MetadataAttributeEditor : Form
    {
        #region Private Variables
        /// <summary>
        /// The node being edited. Its EditElement may be null until OnSave creates it.
        /// </summary>
        private MetadataPropertyTreeNode _editingNode;
        private MetadataPropertyTreeView _editintView;
        /// <summary>
        /// Parent of the attribute nodes. Each child's Data holds its XmlSchemaAttribute, and
        /// IsChanged and OnSave read the name and namespace from it.
        /// </summary>
        private PropertyTreeNode _attrGroupNode;
        /// <summary>
        /// Set by Save before Close, so that FormClosing skips the unsaved-changes prompt.
        /// </summary>
        private bool _IsSaved = false;
        #endregion

        /// <summary>
        /// Class Constructor
        /// </summary>
        /// <param name="editingNode">MetadataPropertyTreeNode</param>
        public MetadataAttributeEditor(MetadataPropertyTreeNode editingNode)
        {
            InitializeComponent();
            this.Icon = Gis.Map.ToolUtils.Icons.MapIcon;
            _editingNode = editingNode;
            this.Text = _editingNode.DisplayName ;

            // Editor Init
            _editintView = new MetadataPropertyTreeView(MetadataService.Instance.XmlService);
            _editintView.ColumnHeadersVisible = false;
            _editintView.ShowLines = false;
            _editintView.Dock = DockStyle.Fill;
            _editintView.BorderStyle = BorderStyle.None;
            _editorContainer.Controls.Add(_editintView);

            // Init tree
            _attrGroupNode = new PropertyTreeNode(_editintView);
            _attrGroupNode.NodeType = PropertyTreeNodeType.PropertyGroup;
            _attrGroupNode.ReadOnly = true;
            _attrGroupNode.DisplayName = ResourceMgr.Instance.GetString(
                "MetadataAtttributeEditor_AttributeGroup");

            XmlAttributeCollection attrs = null;
            // With no element yet, a detached element in a new document supplies an empty
            // attribute collection. Every lookup below then returns null and falls back to the
            // schema default.
            if (_editingNode.EditElement == null)
            {
                XmlDocument xdoc = new XmlDocument();
                XmlElement editingElement = xdoc.CreateElement(
                    _editingNode.NodeSchemaElement.QualifiedName.Name, 
                    _editingNode.NodeSchemaElement.QualifiedName.Namespace);
                attrs = editingElement.Attributes;
            }
            else
            {
                attrs = _editingNode.EditElement.Attributes;
            }

            IList<System.Xml.Schema.XmlSchemaAttribute> xsdAttrs =
                MetadataService.Instance.XmlService.GetSchemaAttributes(_editingNode.NodeSchemaElement);
            foreach (System.Xml.Schema.XmlSchemaAttribute xsdAttr in xsdAttrs)
            {
                PropertyTreeNode attrNode = new PropertyTreeNode(_editintView);
                attrNode.Name = xsdAttr.QualifiedName.Name;
                attrNode.DisplayName = xsdAttr.QualifiedName.Name;
                attrNode.NodeType = PropertyTreeNodeType.Property;
                attrNode.Data = xsdAttr; // type is XmlSchemaAttribute
                // Looks up the attribute by local name and namespace. For example, if "lang" is
                // present as "en", the node shows "en"; if it is absent, the node shows the schema
                // default.
                XmlAttribute valueAttr = attrs[xsdAttr.QualifiedName.Name,
                    xsdAttr.QualifiedName.Namespace];
                if (valueAttr != null)
                {
                    attrNode.Value = valueAttr.Value;
                }
                else
                {
                    // DefaultValue is null when the schema gives no default, and IsChanged and
                    // OnSave treat such an empty value as unset.
                    attrNode.Value = xsdAttr.DefaultValue;
                }

                _attrGroupNode.Nodes.Add(attrNode);
            }

            _editintView.Nodes.Add(_attrGroupNode);
            _attrGroupNode.Expand();
        }

        #region Protected Properties
        /// <summary>
        /// Check whether the attributes changed
        /// </summary>
        protected virtual bool IsChanged
        {
            get
            {
                // Nodes with null or empty values are skipped here, in the same way OnSave skips
                // them.
                foreach (PropertyTreeNode node in _attrGroupNode.Nodes)
                {
                    if (string.IsNullOrEmpty(node.Value))
                    {
                        continue;
                    }

                    // With no element, any non-empty value counts as a change, including a schema
                    // default filled in by the constructor and never touched.
                    if (_editingNode.EditElement == null)
                    {
                        return true;
                    }

                    System.Xml.Schema.XmlSchemaAttribute xsdAttr =
                        node.Data as System.Xml.Schema.XmlSchemaAttribute;
                    XmlAttribute valueAttr = _editingNode.EditElement.Attributes[
                        xsdAttr.QualifiedName.Name, xsdAttr.QualifiedName.Namespace];
                    // Counts as changed when the attribute is missing from the element or its text
                    // differs under ordinal, case-sensitive comparison.
                    if (valueAttr == null || !valueAttr.Value.Equals(node.Value))
                    {
                        return true;
                    }
                }

                return false;
            }
        }
        #endregion

        #region Protected Methods
        /// <summary>
        /// Method to Save Metadata XML
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">EventArgs</param>
        protected virtual void OnSave(object sender, EventArgs e)
        {
            if (_editingNode.EditElement == null)
            {
                // After this call, EditElement is expected to be non-null, because the next line
                // reads its OwnerDocument.
                _editingNode.CreateNewEditElement(_editingNode);
            }

            XmlDocument xdoc = _editingNode.EditElement.OwnerDocument;
            // Clearing first makes the element hold exactly the non-empty values from the tree.
            // Any existing attribute, including one the schema list does not name, is removed.
            _editingNode.EditElement.Attributes.RemoveAll();
            foreach (PropertyTreeNode node in _attrGroupNode.Nodes)
            {
                if (string.IsNullOrEmpty(node.Value))
                {
                    continue;
                }
                System.Xml.Schema.XmlSchemaAttribute xsdAttr =
                    node.Data as System.Xml.Schema.XmlSchemaAttribute;
                // The attribute is created in the element's own document so that Append accepts
                // it.
                XmlAttribute valueAttr = xdoc.CreateAttribute(xsdAttr.QualifiedName.Name,
                    xsdAttr.QualifiedName.Namespace);
                valueAttr.Value = node.Value;

                _editingNode.EditElement.Attributes.Append(valueAttr);
            }
        }

        /// <summary>
        /// Invoked if cancel button is clicked
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">EventArgs</param>
        protected virtual void OnCancel(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Invoked if help button is clicked
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">EventArgs</param>
        protected virtual void OnHelp(object sender, EventArgs e)
        {
            // Passes a fixed help topic key to the service's help handler.
            MetadataService.Instance.HelpHandler(
                "iso_element_name_attribute_editor_dialog_box");
        }
        #endregion

        #region Event Handlers
        /// <summary>
        /// event handler for _btnCancel_Click
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">EventArgs</param>
        void _btnCancel_Click(object sender, EventArgs e)
        {
            // Reset so that the closing handler still prompts about unsaved edits.
            _IsSaved = false;
            this.Close();
        }

        /// <summary>
        /// event handler for _btnSave_Click
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">EventArgs</param>
        void _btnSave_Click(object sender, EventArgs e)
        {
            this.OnSave(sender, e);
            // The flag must be set before Close, because Close raises FormClosing, which reads it.
            _IsSaved = true;
            this.Close();
        }

        /// <summary>
        /// event handler for _btnHelp_Click
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">EventArgs</param>
        void _btnHelp_Click(object sender, EventArgs e)
        {
            this.OnHelp(sender, e);
        }

        /// <summary>
        /// event handler for form closing
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">FormClosingEventArgs</param>
        private void BaseEditor_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Runs for Cancel, Escape and the title-bar close, but not after Save.
            if (_IsSaved == false)
            {
                if (this.IsChanged == true)
                {
                    // Button2 (No) is the default, so pressing Enter keeps the form and its edits.
                    DialogResult result =
                        MessageBox.Show(ResourceMgr.Instance.GetString("EditorNoSaveMsg"),
                        ResourceMgr.Instance.GetString("EditorNoSaveMsgTitle"),
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);
                    if (result == DialogResult.No)
                    {
                        // Cancelling the close leaves the form open with the edits still in the
                        // tree.
                        e.Cancel = true;
                    }
                    else
                    {
                        // Yes discards the edits. Nothing is written back, and the OnCancel hook
                        // runs.
                        this.OnCancel(sender, e);
                    }
                }
                else
                {
                    // With no changes, closing proceeds straight to the OnCancel hook without a
                    // prompt.
                    this.OnCancel(sender, e);
                }
            }
        }
        #endregion
    }
}
