// Autodesk.Map.Metadata (061): the node of an xs:all group (its elements in any order), which GenerateSchemaAll
// creates; written after its sequence sibling.
using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Schema;

using Autodesk.Map.Metadata.Common.UI;
using Autodesk.Map.Metadata.Common.Xml;

namespace Autodesk.Map.Metadata {
    /// <summary>
    /// MetadataAllPropertyTreeNode represents an xml schema all group: each of its elements at most once, in any order.
    /// </summary>
    public class MetadataAllPropertyTreeNode : MetadataBasePropertyTreeNode {
        public override string Name {
            get { return "All"; }
        }

        public override string DisplayName {
            get { return ResourceMgr.Instance.GetString("MetadataNode_TitleAll"); }
        }

        public XmlSchemaAll SchemaAll {
            get { return this.Particle as XmlSchemaAll; }
        }

        public override Boolean ReadOnly {
            get { return true; }
        }

        public override PropertyTreeNodeType NodeType {
            get { return PropertyTreeNodeType.NORMAL; }
        }

        public MetadataAllPropertyTreeNode(XmlService xmlService, XmlSchemaParticle particle) : base(xmlService, particle) { }

        internal override void GenerateSchemaSubNodes(Stack<XmlSchemaElement> generatedElementStack) {
            if (!_isSubNodesCreated) {
                foreach (XmlSchemaObject schemaObject in SchemaAll.Items) {
                    if (schemaObject is XmlSchemaParticle) {
                        GenerateSchemaParticle((XmlSchemaParticle)schemaObject, generatedElementStack);
                    }
                }
            }
            _isSubNodesCreated = true;
        }

        /// <summary>
        /// Each child element node takes its element wherever it stands among childElements (the group has no order);
        /// the returned index is past the last element taken.
        /// </summary>
        internal override int UpdateEditElement(IList<XmlElement> childElements, int startNdx) {
            int endNdx = startNdx;
            foreach (PropertyTreeNode node in Nodes) {
                MetadataPropertyTreeNode childNode = node as MetadataPropertyTreeNode;
                if (childNode == null) continue;
                for (int i = startNdx; i < childElements.Count; i++) {
                    if (childElements[i].LocalName == childNode.Name) {
                        childNode.UpdateEditElement(childElements, i);
                        endNdx = Math.Max(endNdx, i + 1);
                        break;
                    }
                }
            }
            return endNdx;
        }
    }
}
