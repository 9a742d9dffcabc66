namespace Autodesk.Map.Metadata
{
    using System;
    using System.Collections.Generic;
    using System.Windows.Forms;
    using System.Xml;
    using System.Xml.Schema;
    using Autodesk.Map.Metadata.Common.UI;
    using Autodesk.Map.Metadata.Common.Xml;

    /// <summary>
    /// Represents a property tree node in metadata.
    /// </summary>
    public abstract class MetadataBasePropertyTreeNode : PropertyTreeNode
    {
        #region Fields

        /// <summary>
        /// The flag indicates if the sub nodes are created.
        /// </summary>
        protected bool _isSubNodesCreated;

        /// <summary>
        /// The metadata schema element descriptor.
        /// </summary>
        protected ElementDescriptor _descriptor;

        /// <summary>
        /// The node's handler.
        /// </summary>
        private IPropertyTreeViewHandler _handler;

        /// <summary>
        /// The original conditionality.
        /// </summary>
        private PropertyTreeNodeConditionality _originalConditionality;

        /// <summary>
        /// The XML schema particle for the editing property.
        /// </summary>
        private XmlSchemaParticle _particle;

        /// <summary>
        /// The XML service.
        /// </summary>
        private XmlService _xmlService;

        /// <summary>
        /// The editing element.
        /// </summary>
        protected XmlElement _rootEditElement;

        /// <summary>
        /// The element path.
        /// </summary>
        protected string _elementPath;
        #endregion

        /// <summary>
        /// Generates the schema sub nodes.
        /// </summary>
        /// <param name="generatedElementStack">The element stack to be generated.</param>
        internal abstract void GenerateSchemaSubNodes(Stack<XmlSchemaElement> generatedElementStack);

        #region Properties

        /// <summary>
        /// Gets the metadata element descriptor.
        /// </summary>
        public ElementDescriptor Descriptor
        {
            get
            {
                // if not get element descriptor from metadata service
                if (this._descriptor == null && !string.IsNullOrEmpty(this.Name) && MetadataService.Instance.ElementDescriptors.ContainsKey(this.Name))
                {
                    ElementDescriptor desc = MetadataService.Instance.ElementDescriptors[this.Name];

                    // A descriptor whose Item is a string is the same in every context, so the
                    // shared instance is used. Any other Item is cloned, because
                    // RecheckDescription writes a Description that depends on the parent, and a
                    // shared instance would leak it to other nodes with the same name.
                    if (desc.Item is string)
                    {
                        // only item is string type, the element descriptor is shared;
                        this._descriptor = desc;
                    }
                    else
                    {
                        this._descriptor = desc.Clone();
                    }
                }
                else if (this._descriptor == null || string.IsNullOrEmpty(this._descriptor.Name))
                {
                    this._descriptor = new ElementDescriptor();
                    this._descriptor.DisplayName = this.Name;
                    this._descriptor.Description = this.Name;
                    this._descriptor.Name = this.Name;
                }

                return this._descriptor;
            }
        }

        /// <summary>
        /// This picks a description for the current parent only when none is set yet. It reads
        /// _descriptor directly, so the Descriptor getter has not filled it in.
        /// </summary>
        internal void RecheckDescription()
        {
            // when the description is set, ignore it.
            if (this._descriptor == null || !string.IsNullOrEmpty(this._descriptor.Description))
            {
                return;
            }

            if (this._descriptor.Item is string)
            {
                this._descriptor.Description = this._descriptor.Item as string;
            }
            else if (this.Parent == null || string.IsNullOrEmpty(this.Parent.Name))
            {
                this._descriptor.Description = string.Empty;
            }
            else
            {
                if (this._descriptor == null || this._descriptor.Item == null || !(this._descriptor.Item is Descriptions))
                {
                    this._descriptor.Description = string.Empty;
                }
                else
                {
                    Descriptions descriptions = this._descriptor.Item as Descriptions;
                    // The first record whose Parent matches this node's parent name wins. When no
                    // record matches, the description is left empty.
                    for (int i = 0; i < descriptions.Record.Length; i++)
                    {
                        if (descriptions.Record[i].Parent == this.Parent.Name)
                        {
                            this._descriptor.Description = descriptions.Record[i].Content;
                            break;
                        }
                    }

                    if (string.IsNullOrEmpty(this._descriptor.Description))
                    {
                        this._descriptor.Description = string.Empty;
                    }
                }
            }
        }

        /// <summary>
        /// Gets the node's handler.
        /// </summary>
        public IPropertyTreeViewHandler Handler
        {
            get
            {
                return this._handler;
            }
        }

        /// <summary>
        /// Gets or sets the original conditionality.
        /// </summary>
        public PropertyTreeNodeConditionality OriginalConditionality
        {
            get
            {
                return this._originalConditionality;
            }

            set
            {
                this._originalConditionality = value;
            }
        }

        /// <summary>
        /// Gets the XML schema particle object for the editing property.
        /// </summary>
        public XmlSchemaParticle Particle
        {
            get
            {
                return this._particle;
            }
        }

        /// <summary>
        /// Gets the XML service.
        /// </summary>
        public XmlService XmlService
        {
            get
            {
                return this._xmlService;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether the value in the editing
        /// control is valid for the tree node.
        /// </summary>
        /// <returns>true if the value is valid; otherwise, false.</returns>
        public override bool Valid
        {
            get
            {
                // A node with children is valid only if every child is valid. Its own base flag
                // counts only when it has no children.
                int count = this.Nodes.Count;
                if (count > 0)
                {
                    for (int i = 0; i < count; i++)
                    {
                        PropertyTreeNode node = this.Nodes[i];
                        if (!node.Valid)
                        {
                            return false;
                        }
                    }

                    return true;
                }
                else
                {
                    return base.Valid;
                }
            }

            set
            {
                base.Valid = value;
            }
        }

        /// <summary>
        /// Gets the metadata node when current node is in its sub statements; otherwise, null.
        /// </summary>
        public virtual MetadataPropertyTreeNode ParentElementNode
        {
            get
            {
                // Grouping nodes between this node and its element ancestor are skipped. Only a
                // MetadataPropertyTreeNode counts as the element parent.
                for (MetadataBasePropertyTreeNode node = this.Parent as MetadataBasePropertyTreeNode; node != null; node = node.Parent as MetadataBasePropertyTreeNode)
                {
                    if (node is MetadataPropertyTreeNode)
                    {
                        return (MetadataPropertyTreeNode)node;
                    }
                }

                return null;
            }
        }

        /// <summary>
        /// Gets the previous sibling metadata tree node.
        /// </summary>
        public virtual MetadataPropertyTreeNode PrevSiblingElementNode
        {
            get
            {
                if (this.PropertyTreeView == null)
                {
                    return null;
                }
                
                // Rows are scanned upward from this row. Reaching the parent element's own row
                // means nothing earlier belongs to the same parent, so the search stops.
                for (int i = this.RowIndex - 1; i > -1; i--)
                {
                    PropertyTreeNode node = this.PropertyTreeView.GetPropertyTreeNode(i);

                    if (node is MetadataPropertyTreeNode)
                    {
                        if (node.Equals(this.ParentElementNode))
                        {
                            return null;
                        }

                        // Only element nodes whose nearest element ancestor equals this node's
                        // nearest element ancestor count as siblings. Deeper descendants of an
                        // earlier sibling are skipped.
                        if (object.Equals(((MetadataPropertyTreeNode)node).ParentElementNode, this.ParentElementNode))
                        {
                            return (MetadataPropertyTreeNode)node;
                        }
                    }
                }

                return null;
            }
        }

        /// <summary>
        /// Gets the element of editing metadata.
        /// </summary>
        public virtual XmlElement RootEditElement
        {
            get
            {
                // search editing element
                if (this._rootEditElement == null)
                {
                    if (this.Parent is MetadataBasePropertyTreeNode)
                    {
                        this._rootEditElement = ((MetadataBasePropertyTreeNode)this.Parent).RootEditElement;
                    }
                }

                return this._rootEditElement;
            }

            set
            {
                this._rootEditElement = value;
                // Setting the root element pushes it down to every child so the whole subtree
                // shares one root.
                this.UpdateRootEditElement(value);
            }
        }

        /// <summary>
        /// Gets element path. The format looks like: abc/efg/hij.
        /// </summary>
        public virtual string ElementPath
        {
            get
            {
                // The path is computed once and cached. A parent element whose own ElementPath is
                // empty leaves this path unset, so it is computed again on the next read.
                if (string.IsNullOrEmpty(this._elementPath))
                {
                    if (this.ParentElementNode != null)
                    {
                        if (!string.IsNullOrEmpty(this.ParentElementNode.ElementPath))
                        {
                            // The path is the parent's path plus the parent's name. For example,
                            // parent path "a" with parent name "b" gives "a/b". The node's own
                            // name is not part of its path.
                            this._elementPath = this.ParentElementNode.ElementPath + "/" + this.ParentElementNode.Name;
                        }
                    }
                    else if (this.Parent is MetadataBasePropertyTreeNode)
                    {
                        this._elementPath = ((MetadataBasePropertyTreeNode)this.Parent).ElementPath;
                    }
                    else
                    {
                        this._elementPath = string.Empty;
                    }
                }

                return this._elementPath;
            }

            set
            {
                this._elementPath = value;
            }
        }

        #endregion

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the MetadataBasePropertyTreeNode class.
        /// </summary>
        /// <param name="xmlService">the XML service.</param>
        /// <param name="particle">The XML is particale.</param>
        /// <param name="handler">The node handler</param>
        /// <param name="view">The tree node view.</param>
        public MetadataBasePropertyTreeNode(XmlService xmlService, XmlSchemaParticle particle, IPropertyTreeViewHandler handler, PropertyTreeView view)
            : base(view)
        {
            this._handler = handler;
            this._xmlService = xmlService;
            this._particle = particle;

            // update node's conditionality
            if (this._particle.MinOccurs == 0)
            {
                this.Conditionality = PropertyTreeNodeConditionality.Conditional;
            }
            else
            {
                this.Conditionality = PropertyTreeNodeConditionality.Required;
            }

            // A required particle inside an optional container is only required once the container
            // exists. Such a node becomes ConditionalForced. A node that is already Conditional
            // stays Conditional.
            if (this._particle.Parent is XmlSchemaParticle)
            {
                XmlSchemaParticle containerParticle = this._particle.Parent as XmlSchemaParticle;
                if (containerParticle.MinOccurs == 0)
                {
                    if (this.Conditionality == PropertyTreeNodeConditionality.Required)
                    {
                        this.Conditionality = PropertyTreeNodeConditionality.ConditionalForced;
                    }
                }
            }

            // save the conditionality for original conditionality
            this.OriginalConditionality = this.Conditionality;
        }

        /// <summary>
        /// Initializes a new instance of the MetadataBasePropertyTreeNode class.
        /// </summary>
        /// <param name="xmlService">the XML service.</param>
        /// <param name="particle">The XML is particale.</param>
        /// <param name="handler">The node handler</param>
        public MetadataBasePropertyTreeNode(XmlService xmlService, XmlSchemaParticle particle, IPropertyTreeViewHandler handler)
            : this(xmlService, particle, handler, null)
        {
        }

        /// <summary>
        /// Initializes a new instance of the MetadataBasePropertyTreeNode class.
        /// </summary>
        /// <param name="xmlService">the XML service.</param>
        /// <param name="particle">The XML is particale.</param>
        public MetadataBasePropertyTreeNode(XmlService xmlService, XmlSchemaParticle particle)
            : this(xmlService, particle, null)
        {
        }

        #endregion

        /// <summary>
        /// Sets node data type.
        /// </summary>
        /// <param name="node">The target node.</param>
        /// <param name="code">The type code to be set.</param>
        public static void SetDataType(PropertyTreeNode node, XmlTypeCode code)
        {
            switch (code)
            {
                case XmlTypeCode.Text:
                case XmlTypeCode.String:
                case XmlTypeCode.Token:
                    node.DataType = PropertyTreeNodeDataType.TextEditor;
                    break;
                case XmlTypeCode.Date:
                    node.DataType = PropertyTreeNodeDataType.DateEditor;
                    break;
                case XmlTypeCode.DateTime:
                    node.DataType = PropertyTreeNodeDataType.DateTimeEditor;
                    break;
                case XmlTypeCode.Decimal:
                case XmlTypeCode.Double:
                    node.DataType = PropertyTreeNodeDataType.DecimalEditor;
                    break;
                case XmlTypeCode.Integer:
                    node.DataType = PropertyTreeNodeDataType.IntegerEditor;
                    break;
                default:
                    node.DataType = PropertyTreeNodeDataType.TextEditor;
                    break;
            }
        }

        /// <summary>
        /// New property tree node's conditionality.
        /// </summary>
        /// <returns>The new node's conditionality.</returns>
        public PropertyTreeNodeConditionality GetNewConditionality()
        {
            if (this is MetadataPropertyTreeNode)
            {
                MetadataPropertyTreeNode node = (MetadataPropertyTreeNode)this;

                // when current node is not conditional, it is required unless a missing parent is conditional
                if (node.Conditionality != PropertyTreeNodeConditionality.Conditional)
                {
                    if (node.EditElement == null)
                    {
                        // find whether the parent is exist in its hierachy
                        for (MetadataPropertyTreeNode metadata = node.ParentElementNode; metadata != null; metadata = metadata.ParentElementNode)
                        {
                            XmlElement element = metadata.EditElement;
                            if (element == null && metadata.OriginalConditionality == PropertyTreeNodeConditionality.Conditional)
                            {
                                // parent is not exist and parent is conditional, return conditional forced.
                                // That means children is required once the parent exists.
                                return PropertyTreeNodeConditionality.ConditionalForced;
                            }
                        }
                    }

                    return PropertyTreeNodeConditionality.Required;
                }
                else
                {
                    // when the node is an element which has an editing element,
                    // return the required node; otherwise, return the conditional node.
                    if (node.EditElement != null && node.NodeType == PropertyTreeNodeType.Element)
                    {
                        return PropertyTreeNodeConditionality.Required;
                    }
                    else
                    {
                        return PropertyTreeNodeConditionality.Conditional;
                    }
                }
            }
            else
            {
                // Nodes that are not MetadataPropertyTreeNode, such as the choice, sequence and
                // all groupings, take the current conditionality of their nearest element
                // ancestor. With no such ancestor they fall through to Required.
                MetadataPropertyTreeNode node = this.ParentElementNode;
                if (node != null)
                {
                    return node.Conditionality;
                }
            }

            return PropertyTreeNodeConditionality.Required;
        }

        /// <summary>
        /// Updates the new conditionality.
        /// </summary>
        /// <param name="node">The node.</param>
        public static void UpdateNewConditionality(PropertyTreeNode node)
        {
            if (node is MetadataBasePropertyTreeNode)
            {
                PropertyTreeNodeConditionality newConditionality = ((MetadataBasePropertyTreeNode)node).GetNewConditionality();
                // The assignment is skipped when the value is unchanged, so the setter runs only
                // on a real change.
                if (node.Conditionality != newConditionality)
                {
                    node.Conditionality = newConditionality;
                }
            }
        }

        /// <summary>
        /// Creates new editing element for specified node.
        /// </summary>
        /// <param name="node">The target node to be create editing element.</param>
        public void CreateNewEditElement(MetadataPropertyTreeNode node)
        {
            this.CreateNewEditElement(node, true);
        }

        /// <summary>
        /// Creates new editing element for specified node.
        /// </summary>
        /// <param name="node">The target node to be create editing element.</param>
        /// <param name="isNewForced">The flag shows that need to create a new element forced even the node has a editing element.</param>
        public void CreateNewEditElement(MetadataPropertyTreeNode node, bool isNewForced)
        {
            if (node == null)
            {
                return;
            }

            // A top-level element node has no parent node to create it inside. Its element goes
            // into a new document, or is attached under ElementPath in the existing root edit
            // element.
            if (node.ParentElementNode == null)
            {
                // when root editing element and path not exist, create a new element hierachically according the node's name.
                if (node.RootEditElement == null || node.ElementPath == null)
                {
                    // create a new document and element to be edited.
                    XmlDocument doc = new XmlDocument();
                    XmlElement element = XmlService.CreateElement(doc, node.NodeSchemaElement.QualifiedName);
                    node.SetEditElement(element as XmlElement);
                }
                else
                {
                    // create child element
                    XmlDocument doc = node.RootEditElement.OwnerDocument;
                    XmlElement childElement = XmlService.CreateElement(doc, node.NodeSchemaElement.QualifiedName);
                    node.SetEditElement(childElement);

                    // create parent missing elements
                    XmlService.CreateMissingXmlElement(node.ElementPath, node.RootEditElement);

                    // insert the child element
                    XmlElement parentElement = XmlService.FindXmlElement(node.ElementPath, node.RootEditElement);
                    XmlService.InsertXmlElement(childElement, parentElement);
                }
            }
            else
            {
                // The parent element is created first, recursively up the tree. This makes sure
                // ParentElementNode.EditElement is not null when OwnerDocument is read and the
                // child is inserted. The same isNewForced flag is passed to the parent.
                if (node.ParentElementNode.EditElement == null)
                {
                    this.CreateNewEditElement(node.ParentElementNode, isNewForced);
                }

                // With isNewForced true a new element replaces any existing one. With false, an
                // existing edit element is kept and only placed again.
                if (node.EditElement == null || isNewForced)
                {
                    // create a new child element
                    XmlDocument doc = node.ParentElementNode.EditElement.OwnerDocument;
                    XmlElement childElement = XmlService.CreateElement(doc, node.NodeSchemaElement.QualifiedName);
                    node.SetEditElement(childElement);
                }

                // Earlier siblings are walked back past those with no element yet. This keeps the
                // XML child order the same as the tree row order, which follows the schema order.
                MetadataPropertyTreeNode prevSibling = node.PrevSiblingElementNode;

                // find the prev sibling that has edit element
                while (prevSibling != null && prevSibling.EditElement == null)
                {
                    prevSibling = prevSibling.PrevSiblingElementNode;
                }

                // InsertAfter with a null reference makes the element the parent's first child,
                // because no earlier sibling exists in the XML.
                if (prevSibling == null)
                {
                    // insert after null to be the first element
                    node.ParentElementNode.EditElement.InsertAfter(node.EditElement, null);
                }
                else
                {
                    // insert the element
                    node.ParentElementNode.EditElement.InsertAfter(node.EditElement, prevSibling.EditElement);
                }
            }
        }

        /// <summary>
        /// Adds the child node.
        /// </summary>
        /// <param name="childNode">The child node.</param>
        public virtual void AddChildNode(MetadataBasePropertyTreeNode childNode)
        {
        }

        /// <summary>
        /// Removes the child node.
        /// </summary>
        /// <param name="childNode">The child node.</param>
        public virtual void RemoveChildNode(MetadataBasePropertyTreeNode childNode)
        {
        }

        /// <summary>
        /// Generates all the sub nodes for set collection node.
        /// </summary>
        public void GenerateSubNodes()
        {
            // The flag is set even for non-element nodes, so generation is tried at most once per
            // node.
            if (!this._isSubNodesCreated)
            {
                if (this.NodeType == PropertyTreeNodeType.Element)
                {
                    // Because of recursion element, we need to store generated element into stack to check
                    // the element has been generated. When an element node is generated, all its children are
                    // also generated. Thus, we only need to track element node.
                    Stack<XmlSchemaElement> elementStack = new Stack<XmlSchemaElement>();

                    // add current particle element to stack when it is a MetadataPropertyTreeNode.
                    if (this is MetadataPropertyTreeNode)
                    {
                        // The node's own schema element is pushed first, so a child that refers
                        // back to it becomes a circular node instead of recursing without end.
                        elementStack.Push((XmlSchemaElement)this.Particle);
                    }

                    this.GenerateSchemaSubNodes(elementStack);
                }
            }

            this._isSubNodesCreated = true;
        }

        /// <summary>
        /// Generates XmlSchemaParticle to be a tree node structure.
        /// </summary>
        /// <param name="particle">The XmlSchemaParticle element to be generated.</param>
        /// <param name="generatedElementStack">The element stack which can be used to check recursive element.</param>
        protected virtual void GenerateSchemaParticle(XmlSchemaParticle particle, Stack<XmlSchemaElement> generatedElementStack)
        {
            if (particle is XmlSchemaAny)
            {
                this.GenerateSchemaAny((XmlSchemaAny)particle, generatedElementStack);
            }
            else if (particle is XmlSchemaGroupRef)
            {
                this.GenerateSchemaGroupRef((XmlSchemaGroupRef)particle, generatedElementStack);
            }
            else if (particle is XmlSchemaGroupBase)
            {
                this.GenerateSchemaGroupBase((XmlSchemaGroupBase)particle, generatedElementStack);
            }
            else if (particle is XmlSchemaElement)
            {
                this.GenerateSchemaElement((XmlSchemaElement)particle, generatedElementStack);
            }
        }

        /// <summary>
        /// Generates any for schema.
        /// </summary>
        /// <param name="any">Any tag.</param>
        /// <param name="generatedElementStack">The element stack which can be used to check recursive element.</param>
        protected virtual void GenerateSchemaAny(XmlSchemaAny any, Stack<XmlSchemaElement> generatedElementStack)
        {
        }

        /// <summary>
        /// Generates group reference for schema.
        /// </summary>
        /// <param name="groupRef">The group reference element.</param>
        /// <param name="generatedElementStack">The element stack which can be used to check recursive element.</param>
        protected virtual void GenerateSchemaGroupRef(XmlSchemaGroupRef groupRef, Stack<XmlSchemaElement> generatedElementStack)
        {
            // The group's particle may be a sequence, a choice or an all, so it is dispatched by
            // its type.
            this.GenerateSchemaGroupBase(groupRef.Particle, generatedElementStack);
        }

        /// <summary>
        /// Generates schema group.
        /// </summary>
        /// <param name="groupBase">The group.</param>
        /// <param name="generatedElementStack">The element stack which can be used to check recursive element.</param>
        protected virtual void GenerateSchemaGroupBase(XmlSchemaGroupBase groupBase, Stack<XmlSchemaElement> generatedElementStack)
        {
            // check item type
            if (groupBase is XmlSchemaAll)
            {
                this.GenerateSchemaAll((XmlSchemaAll)groupBase, generatedElementStack);
            }
            else if (groupBase is XmlSchemaChoice)
            {
                this.GenerateSchemaChoice((XmlSchemaChoice)groupBase, generatedElementStack);
            }
            else if (groupBase is XmlSchemaSequence)
            {
                this.GenerateSchemaSequence((XmlSchemaSequence)groupBase, generatedElementStack);
            }
        }

        /// <summary>
        /// Generates all for schema.
        /// </summary>
        /// <param name="all">all tag.</param>
        /// <param name="generatedElementStack">The element stack which can be used to check recursive element.</param>
        protected virtual void GenerateSchemaAll(XmlSchemaAll all, Stack<XmlSchemaElement> generatedElementStack)
        {
            MetadataAllPropertyTreeNode allNode = new MetadataAllPropertyTreeNode(this.XmlService, all);
            this.Nodes.Add(allNode);
            allNode.GenerateSchemaSubNodes(generatedElementStack);
        }

        /// <summary>
        /// Generates choice for schema.
        /// </summary>
        /// <param name="choice">The choice element.</param>
        /// <param name="generatedElementStack">The element stack which can be used to check recursive element.</param>
        protected virtual void GenerateSchemaChoice(XmlSchemaChoice choice, Stack<XmlSchemaElement> generatedElementStack)
        {
            decimal maxOccurs = choice.MaxOccurs;
            // MaxOccurs cannot hold "unbounded", so the string form is checked and mapped to
            // decimal.MaxValue. Any value above 1 then builds a collection node.
            if (choice.MaxOccursString != null && choice.MaxOccursString.Equals("unbounded"))
            {
                maxOccurs = decimal.MaxValue;
            }

            if (maxOccurs > 1)
            {
                MetadataChoiceCollectionPropertyTreeNode choiceCollectionNode = new MetadataChoiceCollectionPropertyTreeNode(this.XmlService, choice);
                this.Nodes.Add(choiceCollectionNode);
                choiceCollectionNode.GenerateSchemaSubNodes(generatedElementStack);
            }
            else
            {
                MetadataChoicePropertyTreeNode choiceNode = new MetadataChoicePropertyTreeNode(this.XmlService, choice);
                this.Nodes.Add(choiceNode);
                choiceNode.GenerateSchemaSubNodes(generatedElementStack);
            }
        }

        /// <summary>
        /// Generates sequence for schema.
        /// </summary>
        /// <param name="sequence">The sequence element</param>
        /// <param name="generatedElementStack">The element stack which can be used to check recursive element.</param>
        protected virtual void GenerateSchemaSequence(XmlSchemaSequence sequence, Stack<XmlSchemaElement> generatedElementStack)
        {
            decimal maxOccurs = sequence.MaxOccurs;
            if (sequence.MaxOccursString != null && sequence.MaxOccursString.Equals("unbounded"))
            {
                maxOccurs = decimal.MaxValue;
            }

            if (maxOccurs > 1)
            {
                MetadataSequenceCollectionPropertyTreeNode sequenceCollectionNode = new MetadataSequenceCollectionPropertyTreeNode(this.XmlService, sequence);
                this.Nodes.Add(sequenceCollectionNode);
                sequenceCollectionNode.GenerateSchemaSubNodes(generatedElementStack);
            }
            else if (sequence.Parent is XmlSchemaChoice)
            {
                MetadataSequencePropertyTreeNode sequenceNode = new MetadataSequencePropertyTreeNode(this.XmlService, sequence);
                this.Nodes.Add(sequenceNode);
                sequenceNode.GenerateSchemaSubNodes(generatedElementStack);
            }
            else
            {
                foreach (XmlSchemaObject schemaObj in sequence.Items)
                {
                    if (schemaObj is XmlSchemaAny)
                    {
                        this.GenerateSchemaAny((XmlSchemaAny)schemaObj, generatedElementStack);
                    }
                    else if (schemaObj is XmlSchemaParticle)
                    {
                        this.GenerateSchemaParticle((XmlSchemaParticle)schemaObj, generatedElementStack);
                    }
                }
            }
        }

        /// <summary>
        /// Generates element for schema.
        /// </summary>
        /// <param name="element">The element to be generated.</param>
        /// <param name="generatedElementStack">The element stack which can be used to check recursive element.</param>
        protected virtual void GenerateSchemaElement(XmlSchemaElement element, Stack<XmlSchemaElement> generatedElementStack)
        {
            decimal maxOccurs = element.MaxOccurs;
            if (element.MaxOccursString != null && element.MaxOccursString.Equals("unbounded"))
            {
                maxOccurs = decimal.MaxValue;
            }

            if (maxOccurs > 1)
            {
                MetadataCollectionPropertyTreeNode collectionNode = new MetadataCollectionPropertyTreeNode(this.XmlService, element);
                this.Nodes.Add(collectionNode);
                collectionNode.GenerateSchemaSubNodes(generatedElementStack);
            }
            else
            {
                // substitute element with the order element
                XmlSchemaChoice choice = null;
                // Only element references can have a substitution group. A substitution choice is
                // generated in place of the referenced element.
                if (!element.RefName.IsEmpty)
                {
                    choice = this.XmlService.GetSubstitutionChoice(element);
                }

                if (choice != null)
                {
                    // The choice is given the element's parent, so the code that checks Parent
                    // (sequence placement and conditionality) treats it as if it stood where the
                    // element did.
                    choice.Parent = element.Parent;
                    this.GenerateSchemaChoice(choice, generatedElementStack);
                }
                else
                {
                    // check whether the element is a recursive element.
                    if (this.IsElementExist(generatedElementStack, element))
                    {
                        MetadataCircularPropertyTreeNode circularNode = new MetadataCircularPropertyTreeNode(this.XmlService, element);
                        this.Nodes.Add(circularNode);
                    }
                    else
                    {
                        // push metadata element to stack
                        generatedElementStack.Push(element);

                        // create a metadata node and generate its sub nodes
                        MetadataPropertyTreeNode eleNode = new MetadataPropertyTreeNode(this.XmlService, element, MetadataService.Instance.Handler);
                        this.Nodes.Add(eleNode);

                        // recheck description
                        eleNode.RecheckDescription();
                        eleNode.GenerateSchemaSubNodes(generatedElementStack);

                        // pop metadata element from stack
                        generatedElementStack.Pop();
                    }
                }
            }
        }

        /// <summary>
        /// Occurs before the PropertyTreeNode is removed from the PropertyTreeView
        /// control
        /// </summary>
        /// <param name="sender">The control raises this event</param>
        /// <param name="e">The event data</param>
        protected override void OnBeforeRemove(object sender, PropertyTreeNodeEventArgs e)
        {
        }

        /// <summary>
        /// Occurs after the PropertyTreeNode is removed from the PropertyTreeView
        /// control
        /// </summary>
        /// <param name="sender">The control raises this event</param>
        /// <param name="e">The event data</param>
        protected override void OnAfterRemove(object sender, PropertyTreeNodeEventArgs e)
        {
            // update conditionality
            if (this.PropertyTreeView != null)
            {
                // Removing a node can take away the edit element that made its ancestors Required.
                // Every node in the view, starting from the root, is therefore recomputed, not
                // just this subtree.
                PropertyTreeNode.Visit(this.PropertyTreeView.RootNode, new PropertyTreeNodeVisitHandler(UpdateNewConditionality));
            }
        }

        /// <summary>
        /// Updates the editing metadata root element to the target node.
        /// </summary>
        /// <param name="rootEditElement">The root editing element.</param>
        protected virtual void UpdateRootEditElement(XmlElement rootEditElement)
        {
            foreach (PropertyTreeNode node in this.Nodes)
            {
                ((MetadataBasePropertyTreeNode)node).RootEditElement = rootEditElement;
            }
        }

        /// <summary>
        /// Updates the editing XML element.
        /// </summary>
        /// <param name="childElements">The child elements.</param>
        /// <param name="startNdx">The start index.</param>
        /// <returns>The next index to be update.</returns>
        internal virtual int UpdateEditElement(IList<XmlElement> childElements, int startNdx)
        {
            return startNdx;
        }

        /// <summary>
        /// Determines whether the element has exist in the element stack.
        /// </summary>
        /// <param name="elementStack">The stack which is used to store element.</param>
        /// <param name="element">The element to be checked.</param>
        /// <returns>true if it is exist; otherwise, false.</returns>
        private bool IsElementExist(Stack<XmlSchemaElement> elementStack, XmlSchemaElement element)
        {
            foreach (XmlSchemaElement metadataElement in elementStack)
            {
                if (metadataElement.QualifiedName.Equals(element.QualifiedName) && metadataElement.SchemaTypeName.Equals(element.SchemaTypeName))
                {
                    return true;
                }
            }

            return false;
        }
    }
}
