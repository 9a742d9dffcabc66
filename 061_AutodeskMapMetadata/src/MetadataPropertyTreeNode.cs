/*
 * Binds one schema element particle to an XmlElement and shows it as a tree node. The constructor
 * classifies the node as a simple value or complex, first from the schema type and then from its
 * descriptor. Assigning EditElement regenerates subnodes and hands the element's children to them
 * in order, each child consuming a run from a shared index. The Value and Data setters write into
 * the XML, creating the element on demand or removing it when cleared, then revalidate and refresh
 * conditionality across the whole tree.
 */
using Autodesk.Map.Metadata.Common.UI;
using Autodesk.Map.Metadata.Common.Xml;
using System;
using System.Xml;
using System.Xml.Schema;
using System.Collections.Generic;
using System.Text;

namespace Autodesk.Map.Metadata
{
    /// <summary>
    /// This kind of tree node will describe a metadata node 
    /// </summary>
    public class MetadataPropertyTreeNode : MetadataBasePropertyTreeNode
    {
        /// <summary>
        /// Cached cast of Particle; it stays null when the particle is not an XmlSchemaElement, and
        /// the cast is retried on each read while null.
        /// </summary>
        XmlSchemaElement _nodeSchemaElement = null;
        /// <summary>
        /// the corresponding XmlSchemaElement object for this tree node in the schema
        /// </summary>
        public XmlSchemaElement NodeSchemaElement
        {
            get
            {
                if (_nodeSchemaElement == null)
                {
                    _nodeSchemaElement = Particle as XmlSchemaElement;
                }                
                return _nodeSchemaElement;
            }
        }

        public override string Name
        {
            get
            {
                // An element declared with ref has an empty Name, so the local part of RefName is
                // used instead. The result is cached until the setter replaces it.
                if (string.IsNullOrEmpty(_name))
                {
                    _name = NodeSchemaElement.Name;
                    if (string.IsNullOrEmpty(_name))
                    {
                        _name = NodeSchemaElement.RefName.Name;
                    }
                }
                return _name;
            }
            set
            {
                _name = value;
            }
        }

        public override string DisplayName
        {
            get
            {
                // Descriptor can be null here, so the plain Name is returned as a fallback.
                if (Descriptor == null)
                {
                    // On changing language, unexplained changes get 
                    // programmed on different threads
                    // causing exception - As Descriptors are shared
                    // b/n threads causing it to b not initialized - Should 
                    // be safe to return the underlying Name if this happens                
                    return Name;
                }

                // Items of a collection are numbered from 1; Index 0 displays as "DisplayName 1".
                if (Parent != null && Parent is MetadataCollectionPropertyTreeNode)
                {
                    return Descriptor.DisplayName + " " + (Index + 1);
                }
                return Descriptor.DisplayName;
            }
        }

        public override bool ReadOnly
        {
            get
            {
                // Complex nodes report read-only whatever was set; the setter still stores the
                // value in the base.
                if (NodeType == PropertyTreeNodeType.Complex)
                    return true;

                return base.ReadOnly;
            }
            set
            {
                base.ReadOnly = value;
            }
        }

        protected IList<XmlElement> _childElements;
        /// <summary>
        /// Lazily built list holding only the element children of EditElement, skipping text and
        /// comments. It stays empty when unbound and is cached until the EditElement setter resets
        /// it.
        /// </summary>
        public IList<XmlElement> ChildElements
        {
            get
            {
                if(_childElements == null)
                {
                    _childElements = new List<XmlElement>();
                    if (EditElement != null)
                    {
                        var nodeList = EditElement.ChildNodes;
                        foreach (XmlNode c in nodeList)
                        {
                            if (c is XmlElement)
                            {
                                var e = (XmlElement)c;
                                _childElements.Add(e);
                            }
                        }
                    }
                }
                return _childElements;
            }
        }

        private XmlElement _editElement;
        public XmlElement EditElement
        {
            get
            {
                return _editElement;
            }
            // The order matters: subnodes exist before distribution, and the cache is cleared
            // before ChildElements is read, so the list reflects the new element. Example:
            // children [title, date, date] over nodes [title node, date collection] move the index
            // 0→1, then 1→3.
            set
            {
                _editElement = value;

                // the children list is not initialized, trigger GenerateSubNodes()
                GenerateSubNodes();

                _childElements = null;
                int startNdx = 0;
                for (int i = Nodes.Count, j = 0; j < i; j++)
                {
                    if (Nodes[j] is MetadataPropertyTreeNode)
                    {
                        MetadataPropertyTreeNode childNode = (MetadataPropertyTreeNode)Nodes[j];
                        int endindex = childNode.UpdateEditElement(ChildElements, startNdx);
                        // A plain child that matched nothing is unbound. Because this assignment
                        // re-enters the setter with null, its whole subtree is unbound as well.
                        if (endindex == startNdx)
                        {
                            childNode.EditElement = null;
                        }
                        else { startNdx = endindex; }
                    }
                    else
                    {
                        // Collections and sequences only advance the shared index; they consume
                        // zero or more elements.
                        startNdx = ((MetadataBasePropertyTreeNode)Nodes[j]).UpdateEditElement(ChildElements, startNdx);
                    }
                }
                if (_editElement == null)
                {
                    // An unbound node has an empty cached value, so the Value getter asks the
                    // handler again.
                    _value = string.Empty;
                    return;
                }
                if (NodeType == PropertyTreeNodeType.SimpleValue)
                {
                    // Custom values are left empty so the Value getter takes them from the
                    // handler. Complex nodes keep their previous _value.
                    if (DataType == PropertyTreeNodeDataType.Custom)
                    {
                        _value = string.Empty;
                    }
                    else
                    {
                        _value = _editElement.InnerText.Trim();
                    }
                }
            }
        }

        public override object Data
        {
            get
            {
                // An unbound node returns a fresh element from a throwaway XmlDocument, built for
                // the schema element's qualified name and not attached to the edited document.
                if (EditElement == null)
                {
                    // not need to create a bogus editElement
                    // XmlService.CreateElement will return an object of the right type
                    var doc = new XmlDocument();
                    return XmlService.CreateElement(doc, NodeSchemaElement.QualifiedName);
                }
                return EditElement;
            }
            set
            {
                // The swap relies on CreateNewEditElement leaving EditElement set and attached to
                // a parent, because ReplaceChild is called on that parent.
                if (value != null)
                {
                    if(EditElement == null)
                    {
                        CreateNewEditElement(this);
                    }
                    XmlElement newEditElement = (XmlElement)value;
                    if (newEditElement.OwnerDocument != EditElement.OwnerDocument)
                    {
                        // can't be done through AppendChild; make an import copy.
                        newEditElement = (XmlElement)EditElement.OwnerDocument.ImportNode(newEditElement, true);
                    }
                   
                    // Replacing in place keeps the element's position among its siblings.
                    // Reassigning EditElement then rebinds the subtree to the new element.
                    EditElement.ParentNode.ReplaceChild(newEditElement, _editElement);
                    EditElement = newEditElement;
                }
                else
                {
                    // Clearing a collection item only empties its text, so the occurrence and its
                    // tree node stay. Other nodes detach their element. Nothing happens when
                    // Parent is null.
                    if (Parent != null)
                    {
                        if (Parent is MetadataCollectionPropertyTreeNode)
                        {
                            if (EditElement != null)
                            {
                                EditElement.InnerText = string.Empty;
                            }
                        }
                        else
                        {
                            if (EditElement != null && EditElement.ParentNode != null)
                            {
                                EditElement.ParentNode.RemoveChild(EditElement);
                                EditElement = null;
                            }
                        }
                    }
                }

                // update the newly created conditionality which might change lighting of "(M)" for all mandatory minumum nodes
                if (PropertyTreeView != null)
                    PropertyTreeNode.Visit(PropertyTreeView.RootNode, UpdateNewConditionality);
             
                // Validity is rechecked after every write. An unbound node is marked invalid only
                // when mandatory; otherwise its previous Valid and ErrorMessage remain.
                if (EditElement != null)
                {
                    var sb = new StringBuilder();
                    if (!XmlService.CheckValidity(EditElement, sb))
                    {
                        Valid = false;
                        ErrorMessage = sb.ToString();
                    }
                    else
                    {
                        Valid = true;
                        ErrorMessage = string.Empty;
                    }
                }
                else
                {
                    if (Conditionality == PropertyTreeNodeConditionality.Mandatory)
                    {
                        Valid = false;
                        ErrorMessage = DisplayName + ResourceMgr.Instance.GetString("MetadataEditor_Missing");
                    }
                }
            }
        }

        protected string _value;
        public override string Value
        {
            get
            {
                // Empty is never treated as a settled value, so each read of an empty value asks
                // the handler again, then falls back to the untrimmed InnerText.
                if (_value == null || string.IsNullOrEmpty(_value))
                {
                    _value = MetadataService.Instance.Handler.GetDisplayValue(this);
                    if (string.IsNullOrEmpty(_value) && EditElement != null)
                    {
                        _value = EditElement.InnerText;
                    }
                }
                return _value;
            }
            set
            {
                // Custom data types never touch the XML here; only _value is stored and validated.
                if (DataType != PropertyTreeNodeDataType.Custom)                
                {
                    if (!string.IsNullOrEmpty(value))
                    {
                        if(EditElement == null)
                        {
                            CreateNewEditElement(this);
                        }
                        // A complex node gets its element created but no text written.
                        if (NodeType == PropertyTreeNodeType.SimpleValue)
                        {
                            EditElement.InnerText = value;
                        }
                    }
                    else
                    {
                        // Clearing works like Data set to null, and for non-collection parents it
                        // also prunes ancestors that become empty.
                        if (Parent != null)
                        {
                            if (Parent is MetadataCollectionPropertyTreeNode)
                            {
                                if (EditElement != null)
                                {
                                    EditElement.InnerText = string.Empty;
                                }
                            }
                            else
                            {
                                if (EditElement != null && EditElement.ParentNode != null)
                                {
                                    EditElement.ParentNode.RemoveChild(EditElement);
                                    EditElement = null;
                                }

                                // now if the parents are now empty, remove them too, till we hit a sequence or the A:r.
                                var parent = Parent;
                                MetadataPropertyTreeNode currentNode = this;
                                // Climbs while the parent is a MetadataPropertyTreeNode whose
                                // bound element now has empty InnerText. It stops at an unbound
                                // ancestor, at one that still has text, or at a node of another
                                // kind such as a sequence. InnerText ignores attributes, so an
                                // element with only attributes counts as empty.
                                while (parent != null && parent is MetadataPropertyTreeNode)
                                {
                                    var mptn = (MetadataPropertyTreeNode)parent;
                                    if (mptn.EditElement == null || !string.IsNullOrEmpty(mptn.EditElement.InnerText))
                                    {
                                        break;
                                    }
                                    currentNode = mptn;
                                    parent = mptn.Parent;
                                }
                                // currentNode is the highest emptied ancestor. Example: clearing a
                                // CharacterString under an abstract element leaves the abstract
                                // element empty, so the abstract element itself is removed.
                                if (currentNode != this)
                                {
                                    // Under a collection or sequence collection the emptied
                                    // ancestor only loses its text, so the occurrence is kept.
                                    if (currentNode.Parent is MetadataCollectionBasePropertyTreeNode)
                                    {
                                        currentNode.EditElement.InnerText = string.Empty;
                                    }
                                    else
                                    {
                                        if (currentNode.EditElement != null && currentNode.EditElement.ParentNode != null)
                                        {
                                            currentNode.EditElement.ParentNode.RemoveChild(currentNode.EditElement);
                                            currentNode.EditElement = null;
                                        }
                                    }
                                }
                            }
                        }
                    }

                    // update the newly created conditionality which might change lighting of "(M)" for all mandatory minumum nodes
                    if (PropertyTreeView != null)
                        PropertyTreeNode.Visit(PropertyTreeView.RootNode, UpdateNewConditionality);
                 
                }

                // Assigned after pruning, because unbinding through the EditElement setter resets
                // _value to empty.
                _value = value;
                if (EditElement != null)
                {
                    var sb = new StringBuilder();
                    if (!XmlService.CheckValidity(EditElement, sb))
                    {
                        Valid = false;
                        ErrorMessage = sb.ToString();
                    }
                    else
                    {
                        Valid = true;
                        ErrorMessage = string.Empty;
                    }
                }
                else
                {
                    if (Conditionality == PropertyTreeNodeConditionality.Mandatory)
                    {
                        Valid = false;
                        ErrorMessage = DisplayName + ResourceMgr.Instance.GetString("MetadataEditor_Missing");
                    }
                }
            }
        }
        #region Constructors

        public MetadataPropertyTreeNode(XmlService xmlService, XmlSchemaParticle particle, IPropertyTreeViewHandler handler, PropertyTreeView view) : base(xmlService, particle, handler, view)
            {
            // Assumes NodeSchemaElement is not null, that is, the particle is an element. A simple
            // type maps to a simple value; a complex type with simple content maps to a simple
            // value typed from its Datatype; any other complex type is Complex.
            XmlSchemaType schemaType = NodeSchemaElement.ElementSchemaType;
            if (schemaType is XmlSchemaSimpleType)
            {
                NodeType = PropertyTreeNodeType.SimpleValue;
                SetDataType(this, schemaType.TypeCode);
            }
            else if (schemaType is XmlSchemaComplexType)
            {
                XmlSchemaComplexType schemaComplexType = (XmlSchemaComplexType)schemaType;
                if(schemaComplexType.ContentModel != null && schemaComplexType.ContentModel is XmlSchemaSimpleContent)
                {
                    // handles the case where the SimpleContent contains a <restriction> with a base=xs:string
                    NodeType = PropertyTreeNodeType.SimpleValue;
                    SetDataType(this, schemaComplexType.Datatype.TypeCode);
                }
                else
                {
                    NodeType = PropertyTreeNodeType.Complex;
                }                
            }
            // The descriptor type overrides the schema classification with a case-sensitive match.
            // "Enum" applies only when a default value exists; "Text", "Double" and "Custom"
            // always make a simple value. Descriptor must not be null here.
            if (Descriptor.Type != null)
            {
                if (Descriptor.Type.Equals("Enum"))
                {
                    if (!string.IsNullOrEmpty(Descriptor.DefaultValue))
                        
                    {
                        NodeType = PropertyTreeNodeType.SimpleValue;
                        DataType = PropertyTreeNodeDataType.Enum;
                    }
                }
                else if (Descriptor.Type.Equals("Text"))
                {
                    NodeType = PropertyTreeNodeType.SimpleValue;
                    DataType = PropertyTreeNodeDataType.Text;
                }
                else if (Descriptor.Type.Equals("Double"))
                {
                    NodeType = PropertyTreeNodeType.SimpleValue;
                    DataType = PropertyTreeNodeDataType.Double;
                }
                else if (Descriptor.Type.Equals("Custom"))
                {
                    NodeType = PropertyTreeNodeType.SimpleValue;
                    DataType = PropertyTreeNodeDataType.Custom;
                }
            }

            // The handler is initialized last, so it sees the final node and data types.
            if (Handler != null)
            {
                Handler.Intialize(this);
            }
        }

        public MetadataPropertyTreeNode(XmlService xmlService, XmlSchemaParticle particle, IPropertyTreeViewHandler handler)
            : this(xmlService, particle, handler, null)
        {
        }


        public MetadataPropertyTreeNode(XmlService xmlService, XmlSchemaParticle particle)
            : this(xmlService, particle, null)
        {
        }

        #endregion

        #region Public methods

        internal override int UpdateEditElement(IList<XmlElement> childElements, int startNdx)
        {
            // Consumes at most one element, matched by local name only. Example: with children [a,
            // b], startNdx 0 and Name "b", 0 is returned and the caller unbinds this node.
            if (childElements.Count > startNdx)
            {
                var element = childElements[startNdx];
                if (element.LocalName.Equals(Name))
                {
                    EditElement = element;
                    startNdx++;
                }
            }
            return startNdx;
        }


        /// <summary>
        /// Sets the field alone, without regenerating subnodes, resetting ChildElements or updating
        /// _value as the property does.
        /// </summary>
        internal void SetEditElement(XmlElement editElement)
        {
            _editElement = editElement;
        }


        internal override void GenerateSchemaSubNodes(Stack<XmlSchemaElement> generatedElementStack)
        {
            // Only complex nodes that have not generated yet walk their type's content particle,
            // and the stack is passed along to the particle walk.
            if(!_isSubNodesCreated && NodeType == PropertyTreeNodeType.Complex)
            {
                var childElement = ((XmlSchemaElement)Particle).ElementSchemaType;
                if (childElement is XmlSchemaComplexType)
                {
                    GenerateSchemaParticle(((XmlSchemaComplexType)childElement).ContentTypeParticle, generatedElementStack);
                }
            } 
                        
            // The flag is set even for simple nodes, so later calls do nothing.
            _isSubNodesCreated = true;

            // An example of a complex subnode is:
            //<gmd:abstract>
            //  <gco:CharacterString>Available DEMs for the State of Indiana include 1:24,000 scale 32 and 10-meter DEMs, 1:100,000 scale 32 and 30-meter DEMs, and 1:250,000 scale 32 and 120-meter DEMs.</gco:CharacterString>
            //</gmd:abstract>

            // and the XSD is
            //<xs:element name="abstract" type="gco:CharacterString_PropertyType"/>
            //<xs:complexType name="CharacterString_PropertyType">
            //  <xs:sequence>
            //    <xs:element ref="gco:CharacterString" minOccurs="0"/> <!--- we need to generate this particle -->
            //  </xs:sequence>
            //  <xs:attributeGroup ref="gco:ObjectReference"/>
            //</xs:complexType>
        }


        #endregion
    }
}
