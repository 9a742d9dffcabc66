/*
 * Base for tree nodes standing for a repeated schema element. A subclass supplies CreateNewNode;
 * the node's only tool button calls it to add a record, and GenerateSchemaSubNodes calls it once
 * per MinOccurs to build the required records. The name comes from the particle, which is read as
 * an XmlSchemaElement.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml.Schema;
using Autodesk.Map.Metadata.Common.UI;
using Autodesk.Map.Metadata.Common.Xml;

namespace Autodesk.Map.Metadata
{
    public abstract class MetadataCollectionBasePropertyTreeNode : MetadataBasePropertyTreeNode
    {
        #region abstract method
        public abstract PropertyTreeNode CreateNewNode();
        #endregion

        public override PropertyTreeNodeType NodeType
        {
            get
            {
                return PropertyTreeNodeType.Collection;
            }
        }

        public override bool ReadOnly
        {
            get
            {
                return true;
            }
        }
        
        public override string Name
        {
            get
            {
                // Cached after the first read; a referenced element has no Name, so its RefName is
                // used.
                if (string.IsNullOrEmpty(_name))
                {
                    _name = (Particle as XmlSchemaElement).Name;
                    if (string.IsNullOrEmpty(_name))
                    {
                        _name = (Particle as XmlSchemaElement).RefName.Name;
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
                if (null == Descriptor)
                {
                    return Name;
                }

                // Under a collection node each item is numbered from one: the item at Index 0
                // shows as its display name followed by " 1".
                if ((null != Parent) && (Parent is MetadataCollectionPropertyTreeNode))
                {
                    return Descriptor.DisplayName + " " + (Index+1);
                }
                return Descriptor.DisplayName;
            }
        }

        public virtual bool IsOverflow
        {
            get
            {
                // True while there are fewer children than MinOccurs requires: with MinOccurs 2
                // and one child it returns true.
                if (Particle.MinOccurs > Nodes.Count)
                {
                    return true;
                }
                return false;
            }
        }        

        #region constructor
        /// <summary>
        /// constructor
        /// </summary>
        /// <param name="xmlService"></param>
        /// <param name="particle"></param>
        public MetadataCollectionBasePropertyTreeNode(XmlService xmlService, XmlSchemaParticle particle)
            : base(xmlService, particle)
        {
            ImageMenuStripItem _menuItem = new ImageMenuStripItem(base.PropertyTreeView);
            _menuItem.MenuImage = MetadataRes.add.ToBitmap();
            _menuItem.ToolTipText = ResourceMgr.Instance.GetString("ToolTip_AddRecord");
            _menuItem.ItemClicked +=new MenuStripItemClickedEventHandler(_menuItem_ItemClicked);

            // A new list replaces any tool buttons set earlier, leaving only the add button.
            _toolButtons = new List<IMenuStripItem>();
            _toolButtons.Add(_menuItem);
        }
        #endregion

        private void _menuItem_ItemClicked(object sender, MenuStripItemClickedEventArgs e)
        {
            // The node is expanded so the new record is visible, and the record itself is expanded
            // fully when one was created.
            PropertyTreeNode createdNode = CreateNewNode();

            if (!IsExpanded)
            {
                this.Expand();
            }

            if (null != createdNode)
            {
                createdNode.ExpandAll();
            }
        }

        internal override void GenerateSchemaSubNodes(Stack<XmlSchemaElement> generatedElementStack)
        {
            // Clears the existing records, then creates exactly MinOccurs new ones; MinOccurs is a
            // decimal and is truncated to int, and the returned nodes are not used here.
            Nodes.Clear();

            for (int ndx = 0; ndx < (int)Particle.MinOccurs; ++ndx)
            {
                PropertyTreeNode createdNode = CreateNewNode();
            }
        }
    }
}
