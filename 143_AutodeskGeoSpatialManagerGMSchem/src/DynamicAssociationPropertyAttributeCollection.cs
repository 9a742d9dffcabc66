using System;
using System.ComponentModel;
using OSGeo.FDO.Schema;
using System.Collections.Generic;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// Inserts property descriptors so that a collection stays in the order given by a list of
    /// names, whatever order the descriptors arrive in.
    /// </summary>
    public class PropertySorting
    {
        /// <summary>
        /// Properties whose names are missing from sortedPropertyNames get index -1, so they sort
        /// ahead of every listed name.
        /// </summary>
        public static void InsertProperty(PropertyDescriptorCollection properties, PropertyDescriptor insertingProperty,List<string> sortedPropertyNames)
        {
            // With no ordering list there is nothing to rank against, so the descriptor is simply
            // appended.
            if (sortedPropertyNames == null)
            {
                properties.Add(insertingProperty);
                return;
            }

            // The new position is the count of descriptors already present whose rank is lower.
            // With ranks 0, 2 and 5 present, inserting rank 3 gives position 2, between 2 and 5.
            int insertingIndex = sortedPropertyNames.IndexOf(insertingProperty.Name);
            int insertPosition = 0;
            int currentIndex;
            foreach (PropertyDescriptor property in properties)
            {
                currentIndex = sortedPropertyNames.IndexOf(property.Name);
                // The comparison is strict, so a descriptor with the same rank as one already
                // present goes in front of it.
                if (currentIndex < insertingIndex)
                {
                    insertPosition++;
                }
            }
            
            // The position is worked out from the current contents on every call, so adding
            // descriptors one at a time keeps the whole collection sorted.
            properties.Insert(insertPosition, insertingProperty);
        }
    }

    /// <summary>
    /// Defines the dynamic property collection for Association Property
    /// </summary>
    public class DynamicAssociationPropertyAttributeCollection : AssociationPropertyAttributesCollection, ICustomTypeDescriptor
    {

        // list of properties for AssociationProperty in the sequence in which they appear in the property grid
        private List<string> sortedPropertyNames = new List<string>(
            new string[]
            { 
                AssociationPropertyAttributesCollection.PROP_ASSOCCLASS
                , AssociationPropertyAttributesCollection.PROP_DELRULE
                , AssociationPropertyAttributesCollection.PROP_IDENTITYPROP
                , AssociationPropertyAttributesCollection.PROP_LOCKCASCADE
                , AssociationPropertyAttributesCollection.PROP_MULTIPLICITY
                , AssociationPropertyAttributesCollection.PROP_REVERSENAME
                , AssociationPropertyAttributesCollection.PROP_REVERSEMULTI
                , AssociationPropertyAttributesCollection.PROP_REVERSEPROP 
            }
        );

        /// <summary>
        /// Constructor of DynamicAssociationPropertyAttributeCollection
        /// with the owner class property specified
        /// </summary>
        /// <param name="owner">the owner property</param>
        public DynamicAssociationPropertyAttributeCollection(Property owner) :
            base(owner)
        {
        }

        /// <summary>
        /// Copy the values from itself into the passed instance
        /// </summary>
        /// <returns>cloned instance</returns>
        public override object Clone()
        {
            // The clone is built on the same owner, and cloneData then copies the attribute values
            // across. The sorted name list is recreated by the field initializer.
            DynamicAssociationPropertyAttributeCollection clonedCollection
                = new DynamicAssociationPropertyAttributeCollection(owner);
            cloneData(clonedCollection);
            return clonedCollection;
        }

        /// <summary>
        /// Check if the current property has to be filtered
        /// </summary>
        /// <param name="property">The PropertyDescriptor of the property to be examined</param>
        /// <returns>True if the current property has to be filterd, False otherwise</returns>
        private bool isFiltered(PropertyDescriptor property)
        {
            //filter everything but the associated class if the associated class is empty
            if ("" == associatedClass && !property.Name.Equals(PROP_ASSOCCLASS))
                return true;

            // Once an associated class is set, every property is shown.
            return false;
        }

        /// <summary>
        /// Filter the properties by calling isFilter function to get the collection to be edited on
        /// the PropertyGrid
        /// </summary>
        /// <param name="properties">the original PropertyDescriptorCollection</param>
        /// <returns>the filtered PropertyDescriptorCollection</returns>
        private PropertyDescriptorCollection filterProperties(PropertyDescriptorCollection properties)
        {
            // An empty collection is filled with sorted inserts, so the property grid gets the
            // properties in the order of sortedPropertyNames and not in reflection order.
            PropertyDescriptorCollection tempCollection
                = new PropertyDescriptorCollection( new PropertyDescriptor[0]);
            CustomizedPropertyDescriptor newDescriptor = null;
            foreach (PropertyDescriptor property in properties)
            {
                if (!isFiltered(property))
                {
                    // For an owner that is already created, each descriptor is wrapped with the
                    // extra true argument. Owners that are not yet created get the plain wrapper.
                    if (this.Owner.IsCreated)
                    {
                        newDescriptor = new CustomizedPropertyDescriptor(property,true);
                        PropertySorting.InsertProperty(tempCollection,newDescriptor,sortedPropertyNames);
                    }
                    else
                    {
                        PropertySorting.InsertProperty(tempCollection, new CustomizedPropertyDescriptor(property), sortedPropertyNames);
                    }
                }
            }
            return tempCollection;
        }

        #region ICustomTypeDescriptor implementation -- just call the TypeDescriptor class's same named method

        public string GetClassName()
        {
            // Passing true (noCustomTypeDesc) makes TypeDescriptor skip this class's own
            // ICustomTypeDescriptor. Without it, these forwarding methods would call back into
            // themselves.
            return TypeDescriptor.GetClassName(this, true);
        }

        public AttributeCollection GetAttributes()
        {
            return TypeDescriptor.GetAttributes(this, true);
        }

        public string GetComponentName()
        {
            return TypeDescriptor.GetComponentName(this, true);
        }

        public TypeConverter GetConverter()
        {
            return TypeDescriptor.GetConverter(this, true);
        }

        public EventDescriptor GetDefaultEvent()
        {
            return TypeDescriptor.GetDefaultEvent(this, true);
        }

        public PropertyDescriptor GetDefaultProperty()
        {
            return TypeDescriptor.GetDefaultProperty(this, true);
        }


        public object GetEditor(Type editorBaseType)
        {
            return TypeDescriptor.GetEditor(this, editorBaseType, true);
        }

        public EventDescriptorCollection GetEvents(System.Attribute[] attributes)
        {
            return TypeDescriptor.GetEvents(this, attributes, true);
        }

        public EventDescriptorCollection GetEvents()
        {
            return TypeDescriptor.GetEvents(this, true);
        }

        /// <summary>
        /// Calls the TypeDescriptor's GetProperties() Method and then filter the properties
        /// using the filterProperties. So, the return value is a filtered version of the
        /// original properties collection
        /// </summary>
        /// <param name="attributes"></param>
        /// <returns></returns>
        public PropertyDescriptorCollection GetProperties(System.Attribute[] attributes)
        {
            // Filtering and ordering happen on every call, so a change to the associated class
            // takes effect the next time the grid asks for properties.
            PropertyDescriptorCollection pdc = TypeDescriptor.GetProperties(this, attributes,
                true);
            return filterProperties(pdc);
        }

        /// <summary>
        /// Calls the TypeDescriptor's GetProperties() Method and then filter the properties
        /// using the filterProperties. So, the return value is a filtered version of the
        /// original properties collection
        /// </summary>
        /// <returns>The PropertyDescriptorCollection that holds all the information
        /// required for the ProeprtyGrid to display the right values
        /// </returns>
        public PropertyDescriptorCollection GetProperties()
        {
            PropertyDescriptorCollection pdc = TypeDescriptor.GetProperties(
                this, true);
            return filterProperties(pdc);
        }

        /// <summary>
        /// Just returns the DynamicAssociationPropertyAttributeCollection
        /// </summary>
        /// <param name="pd">not used</param>
        /// <returns>The owner object</returns>
        public object GetPropertyOwner(PropertyDescriptor pd)
        {
            // The descriptors read and write this collection directly, so it is its own property
            // owner.
            return this;
        }

        #endregion

    }
}
