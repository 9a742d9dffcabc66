/*
 * Manages the tree node for a schema choice that may repeat, where each child is a
 * MetadataChoicePropertyTreeNode holding one chosen alternative. CreateNewNode adds an empty
 * choice with a remove button wired to removeItem_ItemClicked, and RemoveChildNode detaches that
 * choice's XML elements from the edit document before dropping it from the tree. UpdateEditElement
 * rebuilds the children from existing XML elements, reading forward from a start index and
 * returning the index after the last element it consumed. It then pads the children up to the
 * particle's MinOccurs.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Schema;

using Autodesk.Map.Metadata.Common.UI;
using Autodesk.Map.Metadata.Common.Xml;

namespace Autodesk.Map.Metadata {
    /// <summary>
    /// MetadataChoiceCollectionPropertyTreeNode represents xml schema choice(http://www.w3.org/TR/2001/REC-xmlschema-1-20010502/datatypes.html#dt-choice)
    /// with maxOccurs > 1.
    /// In metadata profile tree, XmlSchemaChoice of original xml shcema is encapsulated into MetadataChoicePropertyTreeNode which contains
    /// some other necessary information for display or manipulation.
    /// </summary>
    public class MetadataChoiceCollectionPropertyTreeNode : MetadataCollectionBasePropertyTreeNode {
        public override string Name {
            get { return "Choice Collection"; }
        }

        public override string DisplayName {
            get { return ResourceMgr.Instance.GetString("MetadataNode_TitleChoiceCollection"); }
        }

        public MetadataChoiceCollectionPropertyTreeNode(XmlService xmlService, XmlSchemaParticle particle) : base(xmlService, particle) { }

        public override void RemoveChildNode(MetadataBasePropertyTreeNode childNode) {
            // Nodes not owned by this collection are ignored, so neither the XML nor the tree
            // changes.
            if (!this.Nodes.Contains(childNode)) {
                return;
            }
            // The shown code only ever adds MetadataChoicePropertyTreeNode children (in
            // CreateNewNode and UpdateEditElement), so this cast holds for them.
            MetadataChoicePropertyTreeNode node = (MetadataChoicePropertyTreeNode)childNode;
            // update edit element
            if (node.ParentElementNode == null) {
                // With no parent element node, the parent of each leaf element is looked up by its
                // ElementPath under RootEditElement; elements whose document differs from the
                // root's are skipped.
                List<MetadataPropertyTreeNode> propertyTreeNodes = new List<MetadataPropertyTreeNode>();
                GetPropertyTreeNodeUnderSequence(node, propertyTreeNodes);
                foreach (MetadataPropertyTreeNode propertyTreeNode in propertyTreeNodes) {
                    if (node.RootEditElement != null && propertyTreeNode.ElementPath != null &&
                        propertyTreeNode.EditElement != null && propertyTreeNode.EditElement.OwnerDocument.Equals(node.RootEditElement.OwnerDocument)) {
                        // When nothing is found at the path, that element is left in place.
                        XmlElement parentEditElement = XmlService.FindXmlElement(propertyTreeNode.ElementPath, node.RootEditElement);
                        if (parentEditElement != null) {
                            parentEditElement.RemoveChild(propertyTreeNode.EditElement);
                        }
                    }
                }
            } else {
                // With a parent element node, each leaf's element is removed directly from the
                // parent's element, again only when both belong to the same document.
                List<MetadataPropertyTreeNode> propertyTreeNodes = new List<MetadataPropertyTreeNode>();
                GetPropertyTreeNodeUnderSequence(node, propertyTreeNodes);
                foreach (MetadataPropertyTreeNode propertyTreeNode in propertyTreeNodes) {
                    if (node.ParentElementNode.EditElement != null && propertyTreeNode.EditElement != null && 
                        node.ParentElementNode.EditElement.OwnerDocument.Equals(propertyTreeNode.EditElement.OwnerDocument)) {
                        node.ParentElementNode.EditElement.RemoveChild(propertyTreeNode.EditElement);
                    }
                }
            }
            

            //update view tree
            this.Nodes.Remove(childNode);
        }

        /// <summary>
        /// Collects MetadataPropertyTreeNode descendants depth-first and does not look inside them;
        /// other node kinds are recursed through. Example: choice → sequence → [A, B] yields [A,
        /// B].
        /// </summary>
        private void GetPropertyTreeNodeUnderSequence(PropertyTreeNode parentNode, List<MetadataPropertyTreeNode> propertyTreeNodes) {
            if (parentNode.Nodes != null) {
                foreach (PropertyTreeNode node in parentNode.Nodes) {
                    if (node is MetadataPropertyTreeNode) {
                        propertyTreeNodes.Add((MetadataPropertyTreeNode)node);
                    } else {
                        GetPropertyTreeNodeUnderSequence(node, propertyTreeNodes);
                    }
                }
            }
        }

        /// <summary>
        /// The new choice uses the same particle as this collection, and its remove button goes to
        /// position 0 of ToolButtons. It is attached to Nodes before GenerateSubNodes runs.
        /// </summary>
        public override PropertyTreeNode CreateNewNode() {
            MetadataChoicePropertyTreeNode newChoiceNode = new MetadataChoicePropertyTreeNode(XmlService, Particle);

            ImageMenuStripItem removeChoiceMenuStripItem = new ImageMenuStripItem(this.PropertyTreeView);
            removeChoiceMenuStripItem.MenuImage = MetadataRes.remove.ToBitmap();
            removeChoiceMenuStripItem.ToolTipText = ResourceMgr.Instance.GetString("ToolTip_RemoveRecord");
            removeChoiceMenuStripItem.ItemClicked += new MenuStripItemClickedEventHandler(removeItem_ItemClicked);
            newChoiceNode.ToolButtons.Insert(0, removeChoiceMenuStripItem);

            this.Nodes.Add(newChoiceNode);

            newChoiceNode.GenerateSubNodes();
            //fix conditionality bottom up in MetadataPropertyTreeView
            if (this.PropertyTreeView != null) {
                // Walks the whole tree from the root rather than only this branch; this is skipped
                // when the node is not attached to a view.
                PropertyTreeNode.Visit(this.PropertyTreeView.RootNode, MetadataBasePropertyTreeNode.UpdateNewConditionality);
            }
            return newChoiceNode;
        }

        /// <summary>
        /// e.Data carries the clicked node; anything that is not a choice node is ignored.
        /// </summary>
        void removeItem_ItemClicked(object sender, MenuStripItemClickedEventArgs e) {
            MetadataChoicePropertyTreeNode node = e.Data as MetadataChoicePropertyTreeNode;
            if (node != null) {
                RemoveChildNode(node);
            }
        }

        /// <summary>
        /// Each round builds a fresh choice node and tries its hidden alternatives in order at
        /// startNdx. Example: elements [a, b, c] where a matches X, b matches Y and c matches
        /// nothing gives two children and returns 2.
        /// </summary>
        internal override int UpdateEditElement(IList<XmlElement> childElements, int startNdx) {
            this.Nodes.Clear();
            while (true) {
                // A new node is needed each round because one choice node shows only one
                // alternative.
                MetadataChoicePropertyTreeNode newChoiceNode = new MetadataChoicePropertyTreeNode(XmlService, Particle);
                newChoiceNode.GenerateSubNodes();
                int oldNdx = startNdx;
                foreach (MetadataBasePropertyTreeNode child in newChoiceNode.HiddenNodes) {
                    //If a element is not exist, a new element node will be added in mapping function.
                    //So we update edit element every time.
                    startNdx = child.UpdateEditElement(childElements, startNdx);
                    //If edit element is exist, move it from hidden child node to current node
                    if (oldNdx != startNdx) {
                        newChoiceNode.Nodes.Add(child);
                        ImageMenuStripItem removeChoiceMenuStripItem = new ImageMenuStripItem(this.PropertyTreeView);
                        removeChoiceMenuStripItem.MenuImage = MetadataRes.remove.ToBitmap();
                        removeChoiceMenuStripItem.ToolTipText = ResourceMgr.Instance.GetString("ToolTip_RemoveRecord");
                        removeChoiceMenuStripItem.ItemClicked += new MenuStripItemClickedEventHandler(removeItem_ItemClicked);
                        newChoiceNode.ToolButtons.Insert(0, removeChoiceMenuStripItem);
                        // Only the first alternative that consumes elements is kept for this
                        // round.
                        break;
                    }
                }
                //We cannot find any matched element actually
                if (oldNdx == startNdx) {
                    // No alternative advanced the index, so this round's node is discarded and
                    // never added.
                    break;
                }
                this.Nodes.Add(newChoiceNode);
            }

            //We have to generate nodes no matter whether matched element is exist.
            int requiredSubNodeCount = (int)Particle.MinOccurs - this.Nodes.Count;
            for (int i = 0; i < requiredSubNodeCount; i++) {
                CreateNewNode();
            }
            // Padding nodes consume no elements, so the caller continues right after the last
            // matched element.
            return startNdx;
        }
    }
}
