using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Schema;

using Autodesk.Map.Metadata.Common.UI;
using Autodesk.Map.Metadata.Common.Xml;

namespace Autodesk.Map.Metadata {
    /// <summary>
    /// MetadataSequencePropertyTreeNode represents xml schema sequence(http://www.w3.org/TR/2001/REC-xmlschema-1-20010502/datatypes.html#dt-sequence)
    /// with maxOccurs > 1.
    /// In metadata profile tree, XmlSchemaSequence of original xml shcema is encapsulated into MetadataSequencePropertyTreeNode which contains
    /// some other necessary information for display or manipulation.
    /// </summary>
    public class MetadataSequencePropertyTreeNode : MetadataBasePropertyTreeNode {
        private XmlSchemaSequence _schemaSequence;

        public override string Name {
            get { return "Sequence"; }
        }

        public override string DisplayName {
            get { return ResourceMgr.Instance.GetString("MetadataNode_TitleSequence"); }
        }

        /// <summary>
        /// The particle is cast on first use. If it is not a sequence, this returns null and
        /// GenerateSchemaSubNodes throws NullReferenceException.
        /// </summary>
        public XmlSchemaSequence SchemaSequence {
            get {
                if (_schemaSequence == null) {
                    _schemaSequence = this.Particle as XmlSchemaSequence;
                }
                return _schemaSequence;
            }
        }

        public override Boolean ReadOnly {
            get { return true; }
        }

        public override PropertyTreeNodeType NodeType {
            get { return PropertyTreeNodeType.NORMAL; }
        }

        public MetadataSequencePropertyTreeNode(XmlService xmlService, XmlSchemaParticle particle) : base(xmlService, particle) { }

        /// <summary>
        /// Child nodes are built at most once per instance. The flag is set even when NodeType is
        /// not NORMAL, so later calls do nothing.
        /// </summary>
        internal override void GenerateSchemaSubNodes(Stack<XmlSchemaElement> generatedElementStack) {
            if (!_isSubNodesCreated) {
                if (NodeType == PropertyTreeNodeType.NORMAL) {
                    foreach (XmlSchemaObject schemaObject in SchemaSequence.Items) {
                        // XmlSchemaAny derives from XmlSchemaParticle, so it must be tested first
                        // or it would be treated as an ordinary particle.
                        if (schemaObject is XmlSchemaAny) {
                            GenerateSchemaAny((XmlSchemaAny)schemaObject, generatedElementStack);
                        } else if (schemaObject is XmlSchemaParticle) {
                            GenerateSchemaParticle((XmlSchemaParticle)schemaObject, generatedElementStack);
                        }
                    }
                }
            }

            _isSubNodesCreated = true;
        }

        /// <summary>
        /// Children are visited in schema order, and each one consumes its matching elements from
        /// childElements starting at startNdx. The returned index is where the next sibling in the
        /// parent should start matching.
        /// </summary>
        internal override int UpdateEditElement(IList<XmlElement> childElements, int startNdx) {
            foreach (PropertyTreeNode node in Nodes) {
                if (node is MetadataPropertyTreeNode) {
                    MetadataPropertyTreeNode childNode = (MetadataPropertyTreeNode)node;
                    int newNdx = childNode.UpdateEditElement(childElements, startNdx);
                    //Move existed edit element from hidden node to current node.
                    if (newNdx != startNdx && childNode.EditElement != null && !Nodes.Contains(node)) {
                        this.Nodes.Add(childNode);
                    }
                    startNdx = newNdx;
                } else if (node is MetadataCollectionPropertyTreeNode) {
                    MetadataCollectionPropertyTreeNode collectionNode = (MetadataCollectionPropertyTreeNode)node;
                    startNdx = collectionNode.UpdateEditElement(childElements, startNdx);
                    //If edit element is exist, move it from hidden child node to current node
                    if (collectionNode.Nodes.Count > 0) {
                        Nodes.Add(collectionNode);
                    }
                } else if (node is MetadataChoicePropertyTreeNode) {
                    MetadataChoicePropertyTreeNode choiceNode = (MetadataChoicePropertyTreeNode)node;
                    startNdx = choiceNode.UpdateEditElement(childElements, startNdx);
                    //If edit element is exist, move it from hidden child node to current node
                    if (choiceNode.Nodes.Count > 0) {
                        Nodes.Add(choiceNode);
                    }
                } else if (node is MetadataChoiceCollectionPropertyTreeNode) {
                    MetadataChoiceCollectionPropertyTreeNode choiceCollectionNode = (MetadataChoiceCollectionPropertyTreeNode)node;
                    startNdx = choiceCollectionNode.UpdateEditElement(childElements, startNdx);
                    //If edit element is exist, move it from hidden child node to current node
                    if (choiceCollectionNode.Nodes.Count > 0) {
                        Nodes.Add(choiceCollectionNode);
                    }
                } else if (node is MetadataSequencePropertyTreeNode) {
                    MetadataSequencePropertyTreeNode sequenceNode = (MetadataSequencePropertyTreeNode)node;
                    int newNdx = sequenceNode.UpdateEditElement(childElements, startNdx);
                    //Move existed edit element from hidden node to current node.
                    if (newNdx != startNdx && !Nodes.Contains(node)) {
                        this.Nodes.Add(sequenceNode);
                    }
                    startNdx = newNdx;
                } else if (node is MetadataSequenceCollectionPropertyTreeNode) {
                    MetadataSequenceCollectionPropertyTreeNode sequenceCollectionNode = (MetadataSequenceCollectionPropertyTreeNode)node;
                    startNdx = sequenceCollectionNode.UpdateEditElement(childElements, startNdx);
                    //If edit element is exist, move it from hidden child node to current node
                    if (sequenceCollectionNode.Nodes.Count > 0) {
                        Nodes.Add(sequenceCollectionNode);
                    }
                }
            }
            return startNdx;
        }
    }
}
