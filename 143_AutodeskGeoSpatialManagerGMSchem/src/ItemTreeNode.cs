/*
 * Abstract base for the editor's tree nodes. Each node wraps one Item, takes its display text from
 * the item's Name and its key from InternalName, and joins a visitor scheme through Accept. It
 * also maps schema, feature class and property items to image list indexes.
 */
using System;
using System.Windows.Forms;
using OSGeo.FDO.Schema;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public abstract class ItemTreeNode : TreeNode
    {

        /// <summary>
        /// Item the node stands for; subclasses return their typed field.
        /// </summary>
        public abstract Item Item { get;}

        public abstract bool Accept(IActionVisitor visitor, ActionMode mode, params Object[] args);

        #region TreeNode

        /// <summary>
        /// The item must not be null, since its names are read before any subclass code runs.
        /// </summary>
        protected ItemTreeNode(Item item)
            : base (item.Name)
        {
            this.Name = item.InternalName;
        }

        public virtual bool IsRemoveable
        {
            get { return true; }
        }

        /// <summary>
        /// A schema maps to 0. A feature class maps to 7 when its type is ClassType_Class,
        /// otherwise 1 if abstract or 2 if not. Any other node is read as a property: data 4,
        /// geometric 3, object 5, association 6, and -1 for other property types.
        /// </summary>
        public int GetImageIndex()
        {
            if (this is SchemaNode)
            {
                return 0;
            }
            else if (this is FeatureClassNode)
            {
                if (((FeatureClass)this.Item).Type == ClassType.ClassType_Class)
                {
                    return 7;
                }
                else
                {
                    if (((FeatureClass)this.Item).IsAbstract)
                    {
                        return 1;
                    }
                    else
                    {
                        return 2;
                    }
                }
            }
            else
            {
                switch (((Property)this.Item).Type)
                {
                    case PropertyType.PropertyType_DataProperty:
                        return 4;

                    case PropertyType.PropertyType_GeometricProperty:
                        return 3;

                    case PropertyType.PropertyType_ObjectProperty:
                        return 5;

                    case PropertyType.PropertyType_AssociationProperty:
                        return 6;
                }
            }
            return -1;
        }

        public void UpdateImageIndex()
        {
            // Only these two kinds get icons that depend on the item's state; other nodes keep the
            // index they already have.
            if (this is FeatureClassNode || this is PropertyNode)
            {
                this.ImageIndex = this.GetImageIndex();
                this.SelectedImageIndex = this.ImageIndex;
            }
        }
    
        #endregion
    }
}
