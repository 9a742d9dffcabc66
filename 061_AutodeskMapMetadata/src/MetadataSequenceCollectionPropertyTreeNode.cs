/*
 * Represents a repeating xs:sequence. Each item is a MetadataSequencePropertyTreeNode built from
 * the same particle, and it holds the nodes for one round of the sequence. UpdateEditElement
 * builds items greedily, handing each item's children the shared element index until an item
 * consumes nothing, then pads to MinOccurs. Removing an item detaches the XML element of every
 * property node inside it, found by walking through nested non-property nodes, and then drops the
 * item from the tree.
 */
using Autodesk.Map.Metadata.Common.UI;
using Autodesk.Map.Metadata.Common.Xml;
using System;
using System.Xml;
using System.Xml.Schema;
using System.Collections.Generic;

namespace Autodesk.Map.Metadata
{
    public class MetadataSequenceCollectionPropertyTreeNode : MetadataCollectionBasePropertyTreeNode
    {
        #region Public Properties

        override public string Name
        {
            get
            {
                // A default label used until a name is set; it does not affect DisplayName.
                if (string.IsNullOrEmpty(_name))
                {
                    _name = "Sequence Collection";
                }
                return _name;
            }
            set
            {
                _name = value;
            }
        }

        override public string DisplayName
        {
            get
            {
                // Always the localized title, whatever Name holds.
                return ResourceMgr.Instance.GetString("MetadataNode_TitleSequenceCollection");
            }
        }


        #endregion

        #region Constructors

        public MetadataSequenceCollectionPropertyTreeNode(XmlService xmlService, XmlSchemaParticle particle)
            : base(xmlService, particle)
        {
        }

        #endregion

        #region Public methods

        public override void RemoveChildNode(MetadataBasePropertyTreeNode childNode)
        {
            // Items this collection does not own are ignored.
            if (!Nodes.Contains(childNode))
            { return; }

            // sample : if there are 2 nodes that under a "cnt:SE..Node01". - "citationInfo/citation/oth/refs/cnt:SE..Node01(0..n)"
            // in the tree there will be
            // citationInfo
            //   +citation
            //     +oth
            //       +refs (ref(0), ref(0..n), cnt:SE..Node01(0), cnt:SE..Node01(0..n))            
            // the reference list is "/citationInfo/citation/oth/refs/ref/(ext(0..n), cnt(0..1)/cnt:RE..(0..n), OpPlatform(0..1), SupplInfo(0..1), SuppInfo(1))
            //                         /citationInfo/citation/oth/refs/cnt:SE..Node01(ext(0..n), cnt(0..1)/cnt:RE..(0..n), OpPlatform(0..1), SupplInfo(0..1), SuppInfo(1))
            //                         /citationInfo/citation/oth/refs/cnt:SE..Node01(ext(0..n), cnt(0..1)/cnt:RE..(0..n), OpPlatform(0..1), SupplInfo(0..1), SuppInfo(1)"

            var sequenceNode = (MetadataSequencePropertyTreeNode)childNode;
            // With no parent element node, each property node locates its own parent element
            // through its ElementPath under the item's RootEditElement. Unbound nodes are skipped.
            if(sequenceNode.ParentElementNode == null) //under root element
            {
                //need to remove the specified node from a "cnt:SE..Node01(0..n)" sequence

                //first get all propertytree nodes in this "cnt:SE..Node01(0..n)" sequence
                var trees = new List<MetadataPropertyTreeNode>();
                GetPropertyTreeNodeUnderSequence(sequenceNode, trees);
                foreach (var tree in trees)
                {
                    if (sequenceNode.RootEditElement != null
                        && tree.ElementPath != null
                        && tree.EditElement != null
                        && tree.EditElement.OwnerDocument.Equals(sequenceNode.RootEditElement.OwnerDocument))
                    {
                        var oParentElement = XmlService.FindXmlElement(tree.ElementPath, sequenceNode.RootEditElement);
                        if (oParentElement != null)
                        {
                            oParentElement.RemoveChild(tree.EditElement);
                        }
                    }
                }
            }
            else
            {
                // An xs:sequence contributes no element of its own, so the item's elements are
                // removed directly from the enclosing node's EditElement. Nodes from another
                // document and unbound nodes are skipped.
                var trees = new List<MetadataPropertyTreeNode>();
                GetPropertyTreeNodeUnderSequence(sequenceNode, trees);
                foreach (var tree in trees)
                {
                    if (sequenceNode.ParentElementNode.EditElement != null
                        && tree.EditElement != null
                        && sequenceNode.ParentElementNode.EditElement.OwnerDocument.Equals(tree.EditElement.OwnerDocument))
                    {
                        sequenceNode.ParentElementNode.EditElement.RemoveChild(tree.EditElement);
                    }
                }
            }

            // The tree node is removed even when nothing was detached from the XML.
            Nodes.Remove(childNode);
        }

        /// <summary>
        /// Depth-first and in tree order. It collects each MetadataPropertyTreeNode without
        /// descending into it, since its XML children leave with its element, and descends through
        /// any other kind of node.
        /// </summary>
        private void GetPropertyTreeNodeUnderSequence(PropertyTreeNode parentNode, List<MetadataPropertyTreeNode> propertyTreeNodes)
        {
            if (parentNode.Nodes != null)
            {
                foreach (PropertyTreeNode n in parentNode.Nodes)
                {
                    if (n is MetadataPropertyTreeNode)
                    {
                        propertyTreeNodes.Add((MetadataPropertyTreeNode)n);
                    }
                    else
                    {
                        GetPropertyTreeNodeUnderSequence(n, propertyTreeNodes);
                    }
                }
            }
        }

        /// <summary>
        /// Each item reuses this collection's particle. Its remove button is appended to the end of
        /// the toolbar, unlike items of MetadataCollectionPropertyTreeNode.
        /// </summary>
        public override PropertyTreeNode CreateNewNode()
        {
            MetadataSequencePropertyTreeNode newNode = new MetadataSequencePropertyTreeNode(XmlService, Particle);
            ImageMenuStripItem removeItem = new ImageMenuStripItem(PropertyTreeView);
            removeItem.MenuImage = MetadataRes.remove.ToBitmap();
            removeItem.ToolTipText = ResourceMgr.Instance.GetString("ToolTip_RemoveRecord");
            removeItem.ItemClicked += removeItem_ItemClicked;
            newNode.ToolButtons.Add(removeItem);
            // The item is added before its subnodes are generated, and conditionality is then
            // refreshed for the whole tree.
            Nodes.Add(newNode);
            newNode.GenerateSubNodes();
            // update the newly created conditionality which might change lighting of "(M)" for all mandatory minumum nodes
            if (PropertyTreeView != null)
                PropertyTreeNode.Visit(PropertyTreeView.RootNode, UpdateNewConditionality);
            return newNode;
        }

        private void removeItem_ItemClicked(object sender, MenuStripItemClickedEventArgs e)
        {
            // The clicked item arrives in e.Data; anything that is not a sequence item is ignored.
            MetadataSequencePropertyTreeNode toBeRemoved = e.Data as MetadataSequencePropertyTreeNode;
            if (toBeRemoved != null) { RemoveChildNode(toBeRemoved); }
        }

        internal override int UpdateEditElement(IList<XmlElement> childElements, int startNdx)
        {
            Nodes.Clear();
            // Each pass builds a candidate item and lets its children consume elements from the
            // shared index. Example: children [ref, ref, other] with one ref node per item go 0→1
            // and 1→2, then 2→2, so two items are kept and 2 is returned.
            while (true)
            {
                MetadataSequencePropertyTreeNode newNode = new MetadataSequencePropertyTreeNode(XmlService, Particle);
                ImageMenuStripItem removeItem = new ImageMenuStripItem(PropertyTreeView);
                removeItem.MenuImage = MetadataRes.remove.ToBitmap();
                removeItem.ToolTipText = ResourceMgr.Instance.GetString("ToolTip_RemoveRecord");
                removeItem.ItemClicked += removeItem_ItemClicked;
                newNode.ToolButtons.Add(removeItem);
                newNode.GenerateSubNodes();
                int firtstart = startNdx;
                foreach (MetadataBasePropertyTreeNode childNode in newNode.Nodes)
                {
                    startNdx = childNode.UpdateEditElement(childElements, startNdx);
                }
                // A candidate that consumed nothing is discarded, and its absence ends the loop.
                if (firtstart == startNdx) { break; }
                Nodes.Add(newNode);
            }
            // Pads with empty items up to MinOccurs; padded items do not advance the returned
            // index.
            for (int i = (int)Particle.MinOccurs - Nodes.Count, j = 0; j < i; j++)
            {
                CreateNewNode();
            }
            return startNdx;
        }

        #endregion
    }
}
