using System;
using System.Collections.Generic;
using System.Text;
using Autodesk.Map.Metadata.Default.Properties;
using System.Xml;
using Autodesk.Map.Metadata.Common.Xml;
using Autodesk.Map.Metadata.Common.UI;
using System.Windows.Forms;
using System.Collections;
using System.Xml.Serialization;
using System.IO;

namespace Autodesk.Map.Metadata.Default
{
    /// <summary>
    /// IMetadataSpecialization handler implementation.
    /// This default implementation provides default implementation of IMetadataSpecializationHandler.
    /// This implementation will create a metadata tab for each element in the root element for the editor and will create groups for elements with no children.
    /// It will include elements mentioned in default auto - synchronized elements.
    /// </summary>
    public class DefaultSpecializationHandler : IMetadataSpecializationHandler, IPropertyTreeViewHandler
    {
        private List<MetadataBasePropertyTreeNode> _generalTabElements;
        private List<MetadataPropertyTreeNode> _otherElementTabs;
        private List<string> _tabList;
        private List<string> _tabTitleList;
        private List<string> _forcedAutoFieldsList;
        private List<string> _nonForcedAutoFieldsList;
        private bool _isInitialized;
        private MetadataProfile _profile;

        /// <summary>
        /// Constructor
        /// </summary>
        public DefaultSpecializationHandler()
        {
            _generalTabElements = new List<MetadataBasePropertyTreeNode>();
            _otherElementTabs = new List<MetadataPropertyTreeNode>();
            _tabList = new List<string>();
            _tabTitleList = new List<string>();
            _forcedAutoFieldsList = new List<string>();
            _forcedAutoFieldsList.AddRange((
                    new string[]
                    {
                        "AUTOSYNC_WEST_BOUNDING_COORDINATE",
                        "AUTOSYNC_EAST_BOUNDING_COORDINATE",
                        "AUTOSYNC_NORTH_BOUNDING_COORDINATE",
                        "AUTOSYNC_SOUTH_BOUNDING_COORDINATE",
                        "AUTOSYNC_ABSCISSA_RESOLUTION",
                        "AUTOSYNC_ORDINATE_RESOLUTION",
                        "AUTOSYNC_TITLE"
                    }
                )
            );
            _nonForcedAutoFieldsList = new List<string>();
            _nonForcedAutoFieldsList.AddRange((
                    new string[]
                    {
                        "AUTOSYNC_GEOSPATIAL_DATA_PRESENTATION_FORM",
                        "AUTOSYNC_ONLINE_LINKAGE",
                        "AUTOSYNC_ABSTRACT",
                        "AUTOSYNC_NATIVE_DATASET_ENVIRONMENT",
                        "AUTOSYNC_FORMAT_NAME",
                        "AUTOSYNC_TRANSFER_SIZE",
                        "AUTOSYNC_NETWORK_RESOURCE_NAME",
                        "AUTOSYNC_METADATA_DATE",
                        "AUTOSYNC_METADATA_STANDARD_NAME",
                        "AUTOSYNC_METADATA_STANDARD_VERSION",
                        "AUTOSYNC_METADATA_TIME_CONVENTION"
                    }
                )
            );
        }

        /// <summary>
        /// Gets or sets the metadata profile
        /// </summary>
        public MetadataProfile Profile
        {
            get { return _profile; }
            set { _profile = value; }
        }

        /// <summary>
        /// Apply variables to metadata.
        /// </summary>
        /// <param name="metadata">Metadata to work with.</param>
        /// <param name="variables">A dictionary of name / value pairs.</param>
        /// <param name="isForced">Indicates if all the variables should be applied.</param>
        public virtual void ApplyMetadataVariables(Metadata metadata, IDictionary<string, object> variables, bool isForced) 
        {
            if (metadata == null || metadata.Content == null) return;
            // An empty dictionary is still useful here, because the standard name is added below
            // and forced fields with no variable get their elements removed.
            if (variables == null) variables = new Dictionary<string, object>();

            // The standard name always comes from the current profile and overrides any value the
            // caller passed. The caller's dictionary is modified in place: the entry is replaced,
            // not merged.
            if (variables.ContainsKey("AUTOSYNC_METADATA_STANDARD_NAME")) variables.Remove("AUTOSYNC_METADATA_STANDARD_NAME");
            variables.Add("AUTOSYNC_METADATA_STANDARD_NAME", MetadataService.Instance.CurrentProfile.Description);

            XmlElement root = metadata.Content;

            MetadataService service = MetadataService.Instance;

            IDictionary<string, ElementMapping> autoSyncElements = service.AutoSyncElements;

            foreach (KeyValuePair<string, ElementMapping> tuple in autoSyncElements)
            {
                // && binds tighter than ||, so this reads as (forced field with a non-empty
                // FullPath) or (non-forced field and isForced). Forced fields are written on every
                // call. Non-forced fields are written only when isForced is true.
                if (_forcedAutoFieldsList.Contains(tuple.Value.Variable) && string.IsNullOrEmpty(tuple.Value.FullPath)==false || _nonForcedAutoFieldsList.Contains(tuple.Value.Variable)&&isForced == true)
                    FillElementWithVariable(tuple.Value.FullPath, tuple.Value.Variable, root, variables, true);
            }
        }

        /// <summary>
        /// Returns the Metadata root tabs
        /// </summary>
        /// <param name="rootNode">The root property tree node</param>
        /// <returns>A string array of tab names</returns>
        public virtual string[] GetMetadtaTabs(MetadataPropertyTreeNode rootNode)
        {
            SetVariables(rootNode);
            return _tabList.ToArray();
        }

        /// <summary>
        /// Returns the Metadata root tab titles
        /// </summary>
        /// <param name="rootNode">The root property tree node</param>
        /// <returns>A string array of tab titles</returns>
        public virtual string[] GetMetadtaTabTitles(MetadataPropertyTreeNode rootNode)
        {
            SetVariables(rootNode);
            return _tabTitleList.ToArray();
        }

        /// <summary>
        /// Given a metadata tree this method reads a the metadata tree into a collection of metadata notes.
        /// This method populates the list of elements to be shown in one metadata tab.
        /// </summary>
        /// <param name="rootNode">Root node for the metadata editor</param>
        /// <param name="ndx">Index of the metadata tab</param>
        /// <param name="nodeCol">Collection for storing nodes for the tab structure</param>
        public virtual void FillMetadataTabNodes(MetadataPropertyTreeNode rootNode, int ndx, PropertyTreeNodeCollection nodeCol) 
        {
            if (SetVariables(rootNode) == false) return;
            // Index 0 maps to the root-level General tab only when root-level properties exist.
            // The tab's nodes are wrapped in a read-only group.
            if (ndx == 0 && _generalTabElements.Count > 0)
            {
                PropertyTreeNode node = new PropertyTreeNode();
                node.DisplayName = ResourceMgr.Instance.GetString("MetadataEditor_TitleGeneral");
                node.NodeType = PropertyTreeNodeType.Group;
                node.ReadOnly = true;
                nodeCol.Add(node);

                foreach (MetadataBasePropertyTreeNode node2 in _generalTabElements) node.Nodes.Add(node2);
                return;
            }

            // When a General tab exists it occupies index 0, so the remaining indexes shift down
            // by one. For example, with tabs General, A, B, ndx 2 becomes 1 and selects B.
            if (_generalTabElements.Count > 0) ndx--;

            List<MetadataBasePropertyTreeNode> groupNodes = new List<MetadataBasePropertyTreeNode>();
            List<MetadataPropertyTreeNode> singleNodes = new List<MetadataPropertyTreeNode>();

            // ndx must be a valid tab index from GetMetadtaTabs for the same root node. Otherwise
            // _otherElementTabs[ndx] throws.
            foreach (MetadataBasePropertyTreeNode node in _otherElementTabs[ndx].Nodes)
            {
                // Each child's path becomes the tab element's own path plus its name. For example,
                // a tab "idinfo" under root "metadata" gives its children the path
                // "metadata/idinfo".
                node.ElementPath = _otherElementTabs[ndx].ElementPath + "/" + _otherElementTabs[ndx].Name;
                // Leaf properties and non-MetadataPropertyTreeNode children are collected under
                // one General group. Nested MetadataPropertyTreeNode children are added directly
                // after that group, keeping their relative order.
                if (node.NodeType == PropertyTreeNodeType.Property)
                {
                    groupNodes.Add(node);
                }
                else if (node is MetadataPropertyTreeNode)
                {
                    singleNodes.Add((MetadataPropertyTreeNode)node);
                }
                else
                {
                    groupNodes.Add(node);
                }
            }

            // The group node is added only when it would have children, so a tab made only of
            // nested elements shows no empty General group.
            if (groupNodes.Count > 0)
            {
                PropertyTreeNode node = new PropertyTreeNode();
                node.DisplayName = ResourceMgr.Instance.GetString("MetadataEditor_TitleGeneral");
                node.NodeType = PropertyTreeNodeType.Group;
                node.ReadOnly = true;
                nodeCol.Add(node);

                foreach (MetadataBasePropertyTreeNode node2 in groupNodes) node.Nodes.Add(node2);
            }
            foreach (MetadataPropertyTreeNode node2 in singleNodes) nodeCol.Add(node2);
        }

        /// <summary>
        /// Returns the content for the Metadata Overview
        /// </summary>
        /// <param name="metadata">The Metadata object</param>
        /// <param name="node">The configurable property tree node</param>
        /// <returns>string containing overview text.</returns>
        public virtual string GetMetadataOverviewContent(Metadata metadata, PropertyTreeNode node)
        {
            return string.Empty;
        }

        /// <summary>
        /// Formatted string for the value of the property represented by node.
        /// </summary>
        /// <param name="node">MetadataPropertyTreeNode that represents the Metadata property</param>
        /// <returns>A formatted string for DisplayValue property of the DataGridView</returns>
        public virtual string GetDisplayValue(MetadataPropertyTreeNode node)
        {
            return string.Empty;
        }

        /// <summary>
        /// Returns true if the field should be auto generated and should not be shown in the editor UI.
        /// </summary>
        /// <param name="node">Configurable property tree node.</param>
        /// <returns>True if this field is auto synced</returns>
        public virtual bool IsAutoGeneratedField(MetadataPropertyTreeNode node)
        {
            // The path is built the same way as in SetVariables and FillMetadataTabNodes, so it
            // must match the AutoSyncElements keys in that form. The comparison ignores case.
            string path = node.ElementPath + "/" + node.Name;
            IDictionary<string, ElementMapping> autoSyncElements = MetadataService.Instance.AutoSyncElements;

            foreach (KeyValuePair<string, ElementMapping> tuple in autoSyncElements) {
                // Only forced fields are hidden from the editor. Non-forced auto-sync fields stay
                // editable, because they are overwritten only when ApplyMetadataVariables is
                // called with isForced.
                if(string.Compare(path, tuple.Key, true)==0 && _forcedAutoFieldsList.Contains(tuple.Value.Variable)) return true;
            }
            return false;
        }

        /// <summary>
        /// Validates a metadata against the profile
        /// </summary>
        /// <param name="metadata">The metadata to validate</param>
        /// <returns>True if this object can validate a metadata</returns>
        public virtual bool ValidateMetadata(Metadata metadata) 
        {
            if (metadata == null) return false;
            if (metadata.Content == null) return false;
            // Only the root element's local name is compared. The namespace is not checked, and
            // the comparison is case-sensitive.
            if (!metadata.Content.LocalName.Equals(Profile.RootQualifiedName.Name)) return false;
            return true;
        }

        /// <summary>
        /// Creates an empty metadata with a root element
        /// </summary>
        /// <returns>An empty metadata object</returns>
        public virtual Metadata CreateEmptyMetadata()
        {
            XmlDocument doc = new XmlDocument();
            // The root element is created in the profile's namespace with no prefix, so
            // ValidateMetadata accepts the result.
            XmlElement root = doc.CreateElement(Profile.RootQualifiedName.Name, Profile.RootQualifiedName.Namespace);
            Metadata metadata = new Metadata(Profile.Name, root);
            return metadata;
        }

        /// <summary>
        /// Decodes the raw metadata.
        /// </summary>
        /// <param name="metadata">the metadata in the native format to be decoded</param>
        /// <param name="standard">The target standard</param>
        public void DecodeMetadata(Metadata metadata, string standard)
        {
        }

        /// <summary>
        /// Encodes the raw metadata.
        /// </summary>
        /// <param name="metadata">The metadata in the new format to be encoded.</param>
        /// <param name="standard">The target standard</param>
        public void EncodeMetadata(Metadata metadata, string standard)
        {
        }

        /// <summary>
        /// Initializes this element during expand/collapse time.
        /// </summary>
        /// <param name="node">Configurable property tree node.</param>
        public virtual void Intialize(PropertyTreeNode node)
        {          
        }

        /// <summary>
        /// Creates an editing control based on node or null if there is no special editing control needed.
        /// </summary>
        /// <param name="node">The PropertyTreeNode object.</param>
        /// <returns>The editing control down cast as a Type.</returns>
        public virtual Type ConstructEditingType(PropertyTreeNode node)
        {
            // Only MetadataPropertyTreeNode nodes marked CustomEditor get a special control. Null
            // tells the grid to use its default editing control.
            if (node is MetadataPropertyTreeNode && ((MetadataPropertyTreeNode)node).DataType == PropertyTreeNodeDataType.CustomEditor)
                return typeof(DataGridViewCustomEditingControl);
            
            return null;
        }

        /// <summary>
        /// Returns the display value in a format that is applicable to this property.
        /// </summary>
        /// <param name="node">Configurable property tree node.</param>        
        /// <param name="ctrl">The control that is edited.</param>        
        /// <param name="initialFormattedValue">The initial formatted value</param>        
        /// <param name="cellStyle">The cell style</param>        
        public virtual void InitializeEditingControl(Control ctrl, PropertyTreeNode node, object initialFormattedValue, DataGridViewCellStyle cellStyle)
        {
        }

        /// <summary>
        /// Validates if a value is valid given the node.
        /// If the value is not valid then it is displaed in red and user is not allowed to navigate to another property.
        /// </summary>
        /// <param name="node">Configurable property tree node.</param> 
        /// <param name="value">The value to be validated</param>
        /// <returns>True if the value is valid for the property represented by node</returns>
        public virtual bool Validate(PropertyTreeNode node, object value)
        {
            return true;
        }

        /// <summary>
        /// Returns the value data type for node. This will be used to store the value of the node after user edit.
        /// This ensures that the correct data type is used to store the node value.
        /// </summary>
        /// <param name="node">Configurable property tree node.</param>        
        /// <param name="ctrl">The editing control</param>
        /// <returns>The properly parsed value</returns>
        public virtual object ParseValue(PropertyTreeNode node, IDataGridViewEditingControl ctrl)
        {
            return null;
        }

        /// <summary>
        /// Returns the display value in a format that is applicable to this property.
        /// </summary>
        /// <param name="node">Configurable property tree node.</param>        
        /// <param name="e">Event data.</param>        
        public virtual void FormatValue(PropertyTreeNode node, DataGridViewCellFormattingEventArgs e)
        {
        }

        private bool SetVariables(MetadataPropertyTreeNode rootNode)
        {
            // The lists are cleared and rebuilt on every call, so repeated calls with the same
            // tree give the same tabs and never duplicate entries.
            _tabList.Clear();
            _tabTitleList.Clear();
            _generalTabElements.Clear();
            _otherElementTabs.Clear();

            // Direct children of the root are split into two groups. Property nodes, and nodes
            // that are not MetadataPropertyTreeNode, go to the shared General tab. Each
            // MetadataPropertyTreeNode child gets its own tab, in the order the tree lists them.
            foreach (MetadataBasePropertyTreeNode node in rootNode.Nodes)
            {
                // Top-level children get the root name as their path. FillMetadataTabNodes later
                // extends this to "root/tab" for the nodes inside a tab.
                node.ElementPath = rootNode.Name;
                if (node.NodeType == PropertyTreeNodeType.Property)
                {
                    _generalTabElements.Add(node);
                }
                else if (node is MetadataPropertyTreeNode)
                {
                    _otherElementTabs.Add((MetadataPropertyTreeNode)node);
                }
                else
                {
                    _generalTabElements.Add(node);
                }
            }

            // A General tab exists only when some direct child landed in the general list.
            // Otherwise tab index 0 is the first element tab.
            if (_generalTabElements.Count > 0)
            {
                _tabList.Add(ResourceMgr.Instance.GetString("MetadataEditor_TitleGeneral"));
                _tabTitleList.Add(ResourceMgr.Instance.GetString("MetadataEditor_TitleGeneral"));
            }
            foreach (MetadataPropertyTreeNode node in _otherElementTabs)
            {
                _tabList.Add(node.Name);
                _tabTitleList.Add(node.Name);
            }

            // This method always returns true. The flag is set here and cleared only by
            // ResetInitialized.
            _isInitialized = true;
            return _isInitialized;
        }

        /// <summary>
        /// Resets the Intialized property so in the next metadata load the lists will be recreated
        /// </summary>
        public void ResetInitialized()
        {
            _isInitialized = false;
        }

        private void FillElementWithVariable(string elementUniquePath, string variable, XmlElement rootElement, IDictionary<string, object> variables, bool isSimple)
        {
            // A missing variable and a null value are both treated as a request to remove the
            // element, not to leave it as it is.
            if (variables.ContainsKey(variable))
            {
                //Look for the particular element.....
                object variableValue = variables[variable];
                if (variableValue != null)
                {
                    // If the element is missing, it is created along the path and then looked up
                    // again. If it still cannot be found, nothing is written.
                    XmlElement xmlElement = XmlService.FindXmlElement(elementUniquePath, rootElement);
                    if (xmlElement == null)
                    {
                        MetadataService.Instance.XmlService.CreateMissingXmlElement(elementUniquePath, rootElement);
                        xmlElement = XmlService.FindXmlElement(elementUniquePath, rootElement);
                    }

                    if (xmlElement != null)
                    {
                        // In the simple case the value's ToString() result replaces all existing
                        // content of the element.
                        if (isSimple)
                        {
                            //Simple case to find an element fill in the value
                            xmlElement.InnerText = variableValue.ToString();
                        }
                        else
                        {
                            //Complex case to find an element copy some new content in this element
                            StringBuilder builder = new StringBuilder();                           
                          
                            StringWriter writer = new StringWriter(builder);
                            // The value is serialized with its runtime type and empty namespace
                            // declarations. Its attributes are then stripped before it replaces
                            // the target element.
                            XmlSerializer ser = new XmlSerializer(variableValue.GetType());
                            XmlSerializerNamespaces blankNs = new XmlSerializerNamespaces();
                            ser.Serialize(writer, variableValue, blankNs);
                            writer.Close();

                            XmlDocument doc = rootElement.OwnerDocument;
                            doc.LoadXml(builder.ToString());

                            XmlElement newContent = doc.DocumentElement;
                            newContent.RemoveAllAttributes();

                            xmlElement.ParentNode.ReplaceChild(newContent, xmlElement);                            
                        }
                    }
                }
                else
                {
                    XmlElement xmlElement = XmlService.FindXmlElement(elementUniquePath, rootElement);
                    if (xmlElement != null) xmlElement.ParentNode.RemoveChild(xmlElement);
                }
            }
            else
            {
                XmlElement xmlElement = XmlService.FindXmlElement(elementUniquePath, rootElement);
                if (xmlElement != null) xmlElement.ParentNode.RemoveChild(xmlElement);
            }
        }
    }
}
