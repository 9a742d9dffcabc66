/*
 * Holds the repeated occurrences of one schema element as sibling children. Each child is a
 * MetadataPropertyTreeNode built from this collection's particle, with a remove button first in
 * its toolbar. UpdateEditElement binds a consecutive run of matching XML elements and then pads
 * with empty items up to MinOccurs. CreateNewNode adds one item, and RemoveChildNode detaches an
 * item's element from both the XML and the tree.
 */
using Autodesk.Map.Metadata.Common.UI;
using Autodesk.Map.Metadata.Common.Xml;
using System;
using System.Xml;
using System.Xml.Schema;
using System.Collections.Generic;

namespace Autodesk.Map.Metadata
{
    public class MetadataCollectionPropertyTreeNode : MetadataCollectionBasePropertyTreeNode
    {
        #region Constructor     
        public MetadataCollectionPropertyTreeNode(XmlService xmlService, XmlSchemaParticle particle)
            : base(xmlService, particle)
        {
        }

        #endregion

        #region Public methods
        /// <summary>
        /// Items this collection does not own are ignored. With no parent element node, the parent
        /// XML element is looked up through this collection's ElementPath under its
        /// RootEditElement. The tree node is removed last, even when no XML was detached.
        /// </summary>
        public override void RemoveChildNode(MetadataBasePropertyTreeNode childNode)
        {
            if (!Nodes.Contains(childNode))
            { return; }

            MetadataPropertyTreeNode node = (MetadataPropertyTreeNode)childNode;
            if (node.ParentElementNode == null)
            {
                if (node.RootEditElement != null
                    && node.ElementPath != null
                    && node.EditElement != null
                    && node.EditElement.OwnerDocument.Equals(RootEditElement.OwnerDocument))
                {
                    XmlElement oParentElement =
                    XmlService.FindXmlElement(ElementPath, RootEditElement);
                    if (oParentElement != null)
                    {
                        oParentElement.RemoveChild(node.EditElement);
                    }
                }
            }
            else
            {
                if (node.ParentElementNode.EditElement != null
                    && node.EditElement != null
                    && node.EditElement.OwnerDocument.Equals(node.ParentElementNode.EditElement.OwnerDocument))
                {
                    node.ParentElementNode.EditElement.RemoveChild(node.EditElement);
                }
            }

            Nodes.Remove(childNode);
        }

        public override PropertyTreeNode CreateNewNode()
        {
            // Every item reuses the collection's particle, so each one describes another
            // occurrence of the same element.
            var newNode = new MetadataPropertyTreeNode(XmlService, Particle, MetadataService.Instance.Handler);
            ImageMenuStripItem removeItem = new ImageMenuStripItem(PropertyTreeView);
            removeItem.MenuImage = MetadataRes.remove.ToBitmap();
            removeItem.ToolTipText = ResourceMgr.Instance.GetString("ToolTip_RemoveRecord");
            removeItem.ItemClicked += removeItem_ItemClicked;
            newNode.ToolButtons.Insert(0, removeItem);
            // The item is added to Nodes before RecheckDescription, so its Index is known;
            // DisplayName uses that Index for its 1-based suffix.
            Nodes.Add(newNode);
            newNode.RecheckDescription();
            // might as well generate the subnodes in advance
            newNode.GenerateSubNodes();

            // update the newly created conditionality which might change lighting of "(M)" for all mandatory minumum nodes
            if (PropertyTreeView != null)
                PropertyTreeNode.Visit(PropertyTreeView.RootNode, UpdateNewConditionality);

            return newNode;
        }

        private void removeItem_ItemClicked(object sender, MenuStripItemClickedEventArgs e)
        {
            // The clicked item arrives in e.Data; anything that is not a MetadataPropertyTreeNode
            // is ignored.
            MetadataPropertyTreeNode toBeRemoved = e.Data as MetadataPropertyTreeNode;
            if (toBeRemoved != null) { RemoveChildNode(toBeRemoved); }
        }

        internal override int UpdateEditElement(IList<XmlElement> childElements, int startNdx)
        {
            Nodes.Clear();
            // Consumes elements from startNdx and stops at the first one whose local name differs;
            // namespaces are not compared. Example: with Name "date", MinOccurs 2 and children
            // [date, title] from 0, one item is bound, 1 is returned and one empty item is padded
            // in.
            for (int i = startNdx; i < childElements.Count; i++)
            {
                XmlElement child = childElements[i];
                if (!child.LocalName.Equals(Name)) { break; }
                var newNode = new MetadataPropertyTreeNode(XmlService, Particle, MetadataService.Instance.Handler);
                ImageMenuStripItem removeItem = new ImageMenuStripItem(PropertyTreeView);
                removeItem.MenuImage = MetadataRes.remove.ToBitmap();
                removeItem.ToolTipText = ResourceMgr.Instance.GetString("ToolTip_RemoveRecord");
                removeItem.ItemClicked += removeItem_ItemClicked;
                newNode.ToolButtons.Insert(0, removeItem);
                // Subnodes exist before the element is assigned, so the EditElement setter can
                // spread the element's children over them.
                newNode.GenerateSubNodes();
                newNode.EditElement = child;
                Nodes.Add(newNode);
                newNode.RecheckDescription();
                startNdx++;
            }
            // When the bound items already meet MinOccurs, the count is zero or negative and
            // nothing is added. Padded items bind no element and do not advance the returned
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
