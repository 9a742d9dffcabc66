using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Schema;
using Autodesk.Map.Metadata.Common.UI;
using Autodesk.Map.Metadata.Common.Xml;

namespace Autodesk.Map.Metadata
{
    /// <summary>
    /// metadata choice property class
    /// </summary>
    public class MetadataChoicePropertyTreeNode : MetadataBasePropertyTreeNode
    {
        /// <summary>
        /// Popup host for the alternative list shown from the drop-down button.
        /// </summary>
        private PopupWindow _popupWindow;
        private PopupListBox _choiceList;

        /// <summary>
        /// Index into _choiceList of the chosen alternative: 0 means the "None" entry, n means
        /// HiddenNodes[n-1], and -1 means not yet known.
        /// </summary>
        private int _selectedChoiceIndex;

        private DownArrowMenuStripItem _choicMenuItem;
        private XmlSchemaChoice _schemaChoice = null;

        /// <summary>
        /// name of this node
        /// </summary>
        public override string Name
        {
            get
            {
                return "Choice";
            }
        }


        /// <summary>
        /// display name of this node
        /// </summary>
        public override string DisplayName
        {
            get
            {
                return ResourceMgr.Instance.GetString("MetadataNode_TitleChoice");
            }
        }


        /// <summary>
        /// Describes the currently shown alternative through its first child. When the cached
        /// descriptor is for another name, a registered descriptor is looked up; it is shared if
        /// its Item is a string and cloned otherwise. Unknown names get a new descriptor whose
        /// display name is the raw node name. No children gives an empty string.
        /// </summary>
        public string ChoiceName
        {
            get
            {
                if (Nodes.Count > 0)
                {
                    string nodeName = Nodes[0].Name;

                    if ((_descriptor == null) || !String.Equals(_descriptor.Name, nodeName))
                    {
                        if (!String.IsNullOrEmpty(nodeName) && MetadataService.Instance.ElementDescriptors.ContainsKey(nodeName))
                        {
                            ElementDescriptor tempDescriptor = MetadataService.Instance.ElementDescriptors[nodeName];
                            if (tempDescriptor.Item is string)
                            {
                                _descriptor = tempDescriptor;
                            }
                            else
                            {
                                _descriptor = tempDescriptor.Clone();
                            }

                            return _descriptor.DisplayName;
                        }
                    }

                    if ((_descriptor == null) || String.IsNullOrEmpty(_descriptor.Name) || !String.Equals(_descriptor.Name, nodeName))
                    {
                        _descriptor = new ElementDescriptor();
                        _descriptor.DisplayName = nodeName;
                        _descriptor.Description = String.Empty;
                        _descriptor.Name = nodeName;
                    }

                    return _descriptor.DisplayName;
                }

                return string.Empty;
            }
        }

        /// <summary>
        /// Casts Particle lazily; stays null if the particle is not a choice, and a later call will
        /// cast again.
        /// </summary>
        public XmlSchemaChoice SchemaChoice
        {
            get
            {
                if (null == _schemaChoice)
                {
                    _schemaChoice = Particle as XmlSchemaChoice;
                }

                return _schemaChoice;
            }
        }

        public override bool ReadOnly
        {
            get { return true; }
        }

        public override PropertyTreeNodeType NodeType
        {
            get
            {
                return PropertyTreeNodeType.Collection;
            }
        }

        protected IList<PropertyTreeNode> _hiddenNodes;
        /// <summary>
        /// Holds every alternative built from the schema choice; only the selected one is also
        /// placed in Nodes.
        /// </summary>
        public virtual IList<PropertyTreeNode> HiddenNodes
        {
            get
            {
                if (null == _hiddenNodes)
                {
                    _hiddenNodes = new List<PropertyTreeNode>();
                }
                return _hiddenNodes;
            }
        }
        #region constructors
        /// <summary>
        /// constructor
        /// </summary>
        /// <param name="xmlService"></param>
        /// <param name="particle"></param>
        public MetadataChoicePropertyTreeNode(XmlService xmlService, XmlSchemaParticle particle)
            : base(xmlService, particle)
        {
            // The list box closes the popup through its own Closing event, handled in
            // _choiceList_Closing.
            _popupWindow = new PopupWindow();
            _choiceList = new PopupListBox();
            _choiceList.BorderStyle = BorderStyle.None;
            _choiceList.Closing += new EventHandler(_choiceList_Closing);

            _popupWindow.PopupControl = _choiceList;
            _choicMenuItem = new DownArrowMenuStripItem(PropertyTreeView);
            _choicMenuItem.ItemClicked += new MenuStripItemClickedEventHandler(_choicMenuItem_ItemClicked);

            // The drop-down button is the node's tool button for picking an alternative.
            ToolButtons.Add(_choicMenuItem);
            _selectedChoiceIndex = -1;
        }
        #endregion

        /// <summary>
        /// add child node to this node
        /// </summary>
        /// <param name="childNode"></param>
        public override void AddChildNode(MetadataBasePropertyTreeNode childNode)
        {
            // Before ReInitialize has run the alternatives don't exist, so the call is ignored.
            if (!IsInitialized)
            {
                return;
            }

            Nodes.Add(childNode);
            ExpandAll();

            // Creates the XML edit elements for the new alternative after it is in the tree.
            InternalAddChidNode(childNode);
        }

        public override void RemoveChildNode(MetadataBasePropertyTreeNode childNode)
        {
            if (!IsInitialized)
            {
                return;
            }

            // Acts only on an alternative that is both known and currently shown; anything else is
            // ignored.
            if (!HiddenNodes.Contains(childNode) || !Nodes.Contains(childNode))
            {
                return;
            }

            if (childNode is MetadataPropertyTreeNode)
            {
                MetadataPropertyTreeNode propertyTreeNode = childNode as MetadataPropertyTreeNode;
                // A node without a parent element node is detached from the element found at this
                // choice node's ElementPath under RootEditElement; otherwise from its parent
                // element node's EditElement.
                if (null == propertyTreeNode.ParentElementNode)
                {
                    if (null != propertyTreeNode.RootEditElement 
                        && null != propertyTreeNode.ElementPath
                        && null != propertyTreeNode.EditElement
                        && propertyTreeNode.EditElement.OwnerDocument.Equals(RootEditElement.OwnerDocument))
                    {
                        XmlElement parentXmlElement  = XmlService.FindXmlElement(ElementPath, RootEditElement);
                        if (parentXmlElement != null)
                        {
                            parentXmlElement.RemoveChild(propertyTreeNode.EditElement);
                        }
                    }
                }
                else
                {
                    if (null != propertyTreeNode.ParentElementNode.EditElement
                        && null != propertyTreeNode.EditElement
                        && propertyTreeNode.ParentElementNode.EditElement.OwnerDocument.Equals(propertyTreeNode.EditElement.OwnerDocument))
                    {
                        (propertyTreeNode.ParentElementNode.EditElement as XmlElement).RemoveChild(propertyTreeNode.EditElement);
                    }
                }
            }
            else if (childNode is MetadataSequencePropertyTreeNode)
            {
                MetadataSequencePropertyTreeNode propertyTreeNode = childNode as MetadataSequencePropertyTreeNode;

                if (null == propertyTreeNode.ParentElementNode)
                {
                    List<MetadataPropertyTreeNode> childNodes = new List<MetadataPropertyTreeNode>();
                    // A sequence owns no element of its own, so every leaf property node beneath
                    // it is collected and each one's element is removed.
                    GetPropertyTreeNodeUnderSequence(propertyTreeNode, childNodes);

                    foreach (MetadataPropertyTreeNode item in childNodes)
                    {
                        if (null != propertyTreeNode.RootEditElement
                            && null != item.ElementPath
                            && null != item.EditElement
                            && item.EditElement.OwnerDocument.Equals(propertyTreeNode.RootEditElement.OwnerDocument))
                        {
                            XmlElement parentXmlElement = XmlService.FindXmlElement(item.ElementPath, propertyTreeNode.RootEditElement);
                            if (parentXmlElement != null)
                            {
                                parentXmlElement.RemoveChild(item.EditElement);
                            }
                        }
                    }
                }
                else
                {
                    List<MetadataPropertyTreeNode> childNodes = new List<MetadataPropertyTreeNode>();
                    GetPropertyTreeNodeUnderSequence(propertyTreeNode, childNodes);

                    foreach (MetadataPropertyTreeNode item in childNodes)
                    {
                        if (null != propertyTreeNode.ParentElementNode.EditElement
                            && null != item.EditElement
                            && propertyTreeNode.ParentElementNode.EditElement.OwnerDocument.Equals(item.EditElement.OwnerDocument))
                        {
                            (propertyTreeNode.ParentElementNode.EditElement as XmlElement).RemoveChild(item.EditElement);
                        }
                    }
                }
            }
            else if (childNode is MetadataChoicePropertyTreeNode)
            {
                MetadataChoicePropertyTreeNode propertyTreeNode = childNode as MetadataChoicePropertyTreeNode;

                if (null == propertyTreeNode.ParentElementNode)
                {
                    List<MetadataPropertyTreeNode> childNodes = new List<MetadataPropertyTreeNode>();
                    // A nested choice is unpacked the same way, through the same recursive
                    // collector.
                    GetPropertyTreeNodeUnderSequence(propertyTreeNode, childNodes);

                    foreach (MetadataPropertyTreeNode item in childNodes)
                    {
                        if (null != propertyTreeNode.RootEditElement
                            && null != item.ElementPath
                            && null != item.EditElement
                            && item.EditElement.OwnerDocument.Equals(propertyTreeNode.RootEditElement.OwnerDocument))
                        {
                            XmlElement parentXmlElement = XmlService.FindXmlElement(item.ElementPath, propertyTreeNode.RootEditElement);
                            if (parentXmlElement != null)
                            {
                                parentXmlElement.RemoveChild(item.EditElement);
                            }
                        }
                    }
                }
                else
                {
                    List<MetadataPropertyTreeNode> childNodes = new List<MetadataPropertyTreeNode>();
                    GetPropertyTreeNodeUnderSequence(propertyTreeNode, childNodes);

                    foreach (MetadataPropertyTreeNode item in childNodes)
                    {
                        if (null != propertyTreeNode.ParentElementNode.EditElement
                            && null != item.EditElement
                            && propertyTreeNode.ParentElementNode.EditElement.OwnerDocument.Equals(item.EditElement.OwnerDocument))
                        {
                            (propertyTreeNode.ParentElementNode.EditElement as XmlElement).RemoveChild(item.EditElement);
                        }
                    }
                }
            }

            // The tree node is removed last, after its XML elements are gone.
            Nodes.Remove(childNode);
        }

        #region abstract
        /// <summary>
        /// Left empty: alternatives are built by ReInitialize instead.
        /// </summary>
        internal override void GenerateSchemaSubNodes(Stack<XmlSchemaElement> generatedElementStack)
        {
        }

        /// <summary>
        /// Matches the edit XML against the alternatives in schema order, starting at startNdx, and
        /// returns the index after what was consumed. Example: startNdx 3 and the first alternative
        /// is a property node matching element 3; it returns 4, the node is shown, the loop stops
        /// and 4 is returned. If nothing matches, startNdx comes back unchanged and Nodes stays
        /// empty.
        /// </summary>
        internal override int UpdateEditElement(IList<XmlElement> childElements, int startNdx)
        {
            // Rebuilds HiddenNodes and empties Nodes, so the match starts from a clean state.
            ReInitialize();

            int orginalStartNdx = startNdx;
            bool childNodeAdded = false;
            foreach (PropertyTreeNode node in HiddenNodes)
            {
                if (node is MetadataPropertyTreeNode)
                {
                    MetadataPropertyTreeNode propertyTreeNode = node as MetadataPropertyTreeNode;
                    int nextIndex = propertyTreeNode.UpdateEditElement(childElements, startNdx);
                    // A property alternative counts only when it consumed an element and got an
                    // EditElement.
                    if (nextIndex != startNdx && null != propertyTreeNode.EditElement)
                    {
                        if (!Nodes.Contains(node))
                        {
                            Nodes.Add(propertyTreeNode);
                            childNodeAdded = true;
                        }
                    }
                    startNdx = nextIndex;
                }
                else if (node is MetadataCollectionPropertyTreeNode)
                {
                    MetadataCollectionPropertyTreeNode propertyTreeNode = node as MetadataCollectionPropertyTreeNode;
                    startNdx = propertyTreeNode.UpdateEditElement(childElements, startNdx);

                    // Collection-like alternatives are shown when they produced children, even if
                    // the index did not move.
                    if (propertyTreeNode.Nodes.Count > 0)
                    {
                        Nodes.Add(propertyTreeNode);
                        childNodeAdded = true;
                    }
                }
                else if (node is MetadataChoicePropertyTreeNode)
                {
                    MetadataChoicePropertyTreeNode propertyTreeNode = node as MetadataChoicePropertyTreeNode;
                    startNdx = propertyTreeNode.UpdateEditElement(childElements, startNdx);

                    if (propertyTreeNode.Nodes.Count > 0)
                    {
                        Nodes.Add(propertyTreeNode);
                        childNodeAdded = true;
                    }
                }
                else if (node is MetadataChoiceCollectionPropertyTreeNode)
                {
                    MetadataChoiceCollectionPropertyTreeNode propertyTreeNode = node as MetadataChoiceCollectionPropertyTreeNode;
                    startNdx = propertyTreeNode.UpdateEditElement(childElements, startNdx);

                    if (propertyTreeNode.Nodes.Count > 0)
                    {
                        Nodes.Add(propertyTreeNode);
                        childNodeAdded = true;
                    }
                }
                else if (node is MetadataSequencePropertyTreeNode)
                {
                    MetadataSequencePropertyTreeNode propertyTreeNode = node as MetadataSequencePropertyTreeNode;
                    int nextIndex = propertyTreeNode.UpdateEditElement(childElements, startNdx);

                    if (nextIndex != startNdx)
                    {
                        if (!Nodes.Contains(node))
                        {
                            Nodes.Add(propertyTreeNode);
                            childNodeAdded = true;
                        }
                    }
                    startNdx = nextIndex;
                }

                // A choice holds a single alternative, so the first one that is shown or consumes
                // input ends the search.
                if (childNodeAdded || orginalStartNdx != startNdx)
                {
                    break;
                }
            }
            return startNdx;
        }
        #endregion

        protected override void OnAfterAdd(object sender, PropertyTreeNodeEventArgs e)
        {
            // Maps the added node to its list entry; a node outside HiddenNodes gives -1 + 1 = 0,
            // the "None" entry.
            _selectedChoiceIndex = HiddenNodes.IndexOf(e.Node) + 1;
            base.OnAfterAdd(sender, e);
        }

        protected override void OnAfterRemove(object sender, PropertyTreeNodeEventArgs e)
        {
            _selectedChoiceIndex = -1;
            base.OnAfterRemove(sender, e);
        }

        protected override void UpdateRootEditElement(XmlElement rootEditElement)
        {
            // Every alternative, including hidden ones, gets the root, so any of them can build
            // elements when selected later.
            foreach (PropertyTreeNode node in HiddenNodes)
            {
                (node as MetadataBasePropertyTreeNode).RootEditElement = rootEditElement;
            }
        }

        #region internal methods
        /// <summary>
        /// Only leaf property nodes own elements; group nodes are walked recursively down to their
        /// leaves.
        /// </summary>
        private void InternalAddChidNode(MetadataBasePropertyTreeNode childNode)
        {
            if (childNode is MetadataPropertyTreeNode)
            {
                CreateNewEditElement(childNode as MetadataPropertyTreeNode, false);
            }
            else
            {
                foreach (MetadataBasePropertyTreeNode node in childNode.Nodes)
                {
                    InternalAddChidNode(node);
                }
            }
        }

        /// <summary>
        /// Flattens the subtree depth-first, keeping only MetadataPropertyTreeNode leaves, whatever
        /// the parent type.
        /// </summary>
        private void GetPropertyTreeNodeUnderSequence(PropertyTreeNode parentNode, List<MetadataPropertyTreeNode> propertyTreeNodes)
        {
            if (parentNode.Nodes != null)
            {
                foreach (PropertyTreeNode childNode in parentNode.Nodes)
                {
                    if (childNode is MetadataPropertyTreeNode)
                    {
                        propertyTreeNodes.Add(childNode as MetadataPropertyTreeNode);
                    }
                    else
                    {
                        GetPropertyTreeNodeUnderSequence(childNode, propertyTreeNodes);
                    }
                }
            }
        }
        #endregion

        private void _choicMenuItem_ItemClicked(object sender, MenuStripItemClickedEventArgs e)
        {
            if (!IsInitialized)
            {
                // Builds the alternatives and list entries on first use.
                ReInitialize();
            }

            if (null != PropertyTreeView)
            {
                // Opens the popup just left of and below the cursor: with the mouse at (500, 300)
                // and a popup 200 wide, it opens at left 310, top 302.
                _popupWindow.Left = Control.MousePosition.X - _popupWindow.Width + 10;
                _popupWindow.Top = Control.MousePosition.Y +2;
                _popupWindow.Show(true);
                _choiceList.Focus();

                // Preselects the current alternative; at -1 the list ends up with nothing
                // selected.
                if (0 != _selectedChoiceIndex)
                {
                    _choiceList.SelectedIndex = _selectedChoiceIndex;
                }
                else
                {
                    _choiceList.SelectedIndex = 0;
                }
                
            }
        }

        private void _choiceList_Closing(object sender, EventArgs e)
        {
            // Escape or no selection changes nothing and only hides the popup.
            if (PopupResult.Ok == _choiceList.Result && -1 != _choiceList.SelectedIndex)
            {
                if (_choiceList.SelectedIndex != _selectedChoiceIndex)
                {
                    // The old alternative is removed only when one is recorded (index above 0); at
                    // -1 or 0 nothing is removed.
                    if (_selectedChoiceIndex > 0)
                    {
                        RemoveChildNode(HiddenNodes[_selectedChoiceIndex-1] as MetadataBasePropertyTreeNode);
                    }

                    // Picking "None" (index 0) only removes; any other entry adds
                    // HiddenNodes[index-1].
                    if (0 != _choiceList.SelectedIndex)
                    {
                        AddChildNode(HiddenNodes[_choiceList.SelectedIndex-1] as MetadataBasePropertyTreeNode);
                    }
                        
                    _selectedChoiceIndex = _choiceList.SelectedIndex;
                }

                // Sub nodes are regenerated and the node expanded even when the same entry was
                // picked again.
                GenerateSubNodes();
                Expand();
            }

            _popupWindow.Hide();
        }

        private void ReInitialize()
        {
            // Both lists are emptied, so repeat calls do not duplicate alternatives.
            Nodes.Clear();
            HiddenNodes.Clear();
            foreach (XmlSchemaObject schemaItem in SchemaChoice.Items)
            {
                // Each schema item gets the choice as parent before its tree nodes are built.
                schemaItem.Parent = SchemaChoice;

                if (schemaItem is XmlSchemaAny)
                {
                    GenerateSchemaAny(schemaItem as XmlSchemaAny, new Stack<XmlSchemaElement>());
                }
                else if (schemaItem is XmlSchemaParticle)
                {
                    GenerateSchemaParticle(schemaItem as XmlSchemaParticle, new Stack<XmlSchemaElement>());
                }
            }

            _choiceList.Items.Clear();
            // "None" takes list entry 0, so each alternative's list index is its HiddenNodes index
            // plus one.
            _choiceList.Items.Add(ResourceMgr.Instance.GetString("String_None"));

            // The nodes the generate calls left in Nodes become the hidden alternatives, each
            // listed by its display name.
            foreach (PropertyTreeNode node in Nodes)
            {
                HiddenNodes.Add(node);
                _choiceList.Items.Add(node.DisplayName);
            }

            // Nodes is emptied again, so nothing is shown until an alternative is chosen or
            // matched.
            Nodes.Clear();
            IsInitialized = true;
        }

        #region internal class
        /// <summary>
        /// List box used as the popup content; a double-click or Enter closes it with Ok and Escape
        /// closes it with Cancel, each by raising Closing.
        /// </summary>
        private class PopupListBox : ListBox, IPopupControl
        {
            /// <summary>
            /// Starts as Ok; each closing key or double-click sets it again before Closing is
            /// raised.
            /// </summary>
            private PopupResult _result = PopupResult.Ok;

            #region IPopupControl Members

            public Control InnerControl
            {
                get { return this; }
            }

            public event EventHandler Closing;

            public PopupResult Result
            {
                get { return _result; }
            }

            #endregion

            protected override void OnMouseDoubleClick(MouseEventArgs e)
            {
                base.OnMouseDoubleClick(e);
                _result = PopupResult.Ok;
                if (null != Closing)
                {
                    Closing(this, new EventArgs());
                }
            }

            protected override void OnKeyDown(KeyEventArgs e)
            {
                base.OnKeyDown(e);

                switch (e.KeyCode)
                {
                    case Keys.Enter:
                        _result = PopupResult.Ok;
                        if (null != Closing)
                        {
                            Closing(this, new EventArgs());
                        }
                        break;
                    case Keys.Escape:
                        _result = PopupResult.Cancel;
                        if (null != Closing)
                        {
                            Closing(this, new EventArgs());
                        }
                        break;
                }
            }
        }
        #endregion
    }
}
