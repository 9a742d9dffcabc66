/*
 * Tree node for a complex element whose children are built only when asked for. The constructor
 * marks subnodes as already created, so the schema walk skips this node, and it puts a toggle
 * button first in the toolbar. A click either generates the children or discards them and detaches
 * the bound XmlElement. UpdateEditElement binds at most one matching element and re-enables
 * generation, so the EditElement setter can build children for it.
 */
using Autodesk.Map.Metadata.Common.UI;
using Autodesk.Map.Metadata.Common.Xml;
using System;
using System.Xml;
using System.Xml.Schema;
using System.Collections.Generic;

namespace Autodesk.Map.Metadata
{
    /// <summary>
    /// Specifically designed for circular references (such as gmd:contact)
    /// that have a ForceExpand()/CollapseExpand() view control madness.
    /// </summary>
    public class MetadataCircularPropertyTreeNode : MetadataPropertyTreeNode
    {        
        /// <summary>
        /// Toggle button; its image shows the next action: expand while the node has no children,
        /// collapse while they are shown.
        /// </summary>
        ImageMenuStripItem _menuItem;
        public override Autodesk.Map.Metadata.Common.UI.PropertyTreeNodeType NodeType
        {
            get
            {
                return PropertyTreeNodeType.Complex;
            }
            
        }
        #region Constructors

        public MetadataCircularPropertyTreeNode(XmlService xmlService, XmlSchemaParticle particle, IPropertyTreeViewHandler handler, PropertyTreeView view)
            : base(xmlService, particle, handler, view)
        {
            // Setting the flag here makes GenerateSchemaSubNodes skip this node until the button
            // or UpdateEditElement clears it.
            _isSubNodesCreated = true;                     
            _menuItem = new ImageMenuStripItem(PropertyTreeView);
            _menuItem.MenuImage = MetadataRes.expand_all.ToBitmap();
            _menuItem.ToolTipText = ResourceMgr.Instance.GetString("ToolTip_RemoveRecord");
            _menuItem.ItemClicked += _menuItem_ItemClicked;
            ToolButtons.Insert(0, _menuItem);
        }

        public MetadataCircularPropertyTreeNode(XmlService xmlService, XmlSchemaParticle particle, IPropertyTreeViewHandler handler)
            : this(xmlService, particle, handler, null)
        {
        }


        public MetadataCircularPropertyTreeNode(XmlService xmlService, XmlSchemaParticle particle)
            : this(xmlService, particle, null)
        {
        }

        #endregion

        #region Public methods

        internal override int UpdateEditElement(IList<XmlElement> childElements, int startNdx)
        {
            // Children are dropped first, so a rebind leaves the node empty unless an element
            // matches below.
            Nodes.Clear();
            if (childElements.Count > startNdx)
            {
                var element = childElements[startNdx];
                if (element.LocalName.Equals(Name))
                {
                    // The flag must be cleared before the EditElement assignment, because that
                    // setter calls GenerateSubNodes and spreads the element's children over the
                    // result. A match consumes one element; with no match, startNdx comes back
                    // unchanged.
                    _isSubNodesCreated = false;
                    EditElement = element;
                    startNdx++;
                }
            }
            return startNdx;
        }


        #endregion

        #region Event Handling

        private void _menuItem_ItemClicked(object sender, MenuStripItemClickedEventArgs e)
        {
            // Having children means collapse. The element is detached through ElementPath under
            // RootEditElement when there is no parent element node, and otherwise from the parent
            // node's EditElement. The owner-document check keeps RemoveChild within one document.
            if (Nodes.Count > 0)
            {
                Nodes.Clear();

                if (ParentElementNode == null)
                {
                    if (RootEditElement != null
                        && ElementPath != null
                        && EditElement != null
                        && EditElement.OwnerDocument.Equals(RootEditElement.OwnerDocument))
                    {
                        XmlElement oParentElement =
                        XmlService.FindXmlElement(ElementPath, RootEditElement);
                        if (oParentElement != null)
                        {
                            oParentElement.RemoveChild(EditElement);
                        }
                    }
                }
                else
                {
                    if (ParentElementNode.EditElement != null
                        && EditElement != null
                        && EditElement.OwnerDocument.Equals(ParentElementNode.EditElement.OwnerDocument))
                    {
                        ParentElementNode.EditElement.RemoveChild(EditElement);
                    }
                }

                _menuItem.MenuImage = MetadataRes.expand_all.ToBitmap();                    
            }
            else
            {
                // Collapsing leaves the flag true, so it is reset here before the schema children
                // are generated again.
                _isSubNodesCreated = false;
                GenerateSubNodes();
                _menuItem.MenuImage = MetadataRes.collapse_all.ToBitmap();
            }            
        }

        #endregion
    }
}
