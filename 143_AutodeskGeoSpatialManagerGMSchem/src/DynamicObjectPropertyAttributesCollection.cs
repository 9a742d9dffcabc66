/*
 * Presents this collection's attribute values, among them class name, list type and order, to a
 * property grid by implementing ICustomTypeDescriptor. The grid calls GetProperties, which fetches
 * the class's own descriptors from TypeDescriptor and passes them through filterProperties. There
 * each descriptor is wrapped in a CustomizedPropertyDescriptor and inserted into a fresh
 * collection, in the order set by sortedPropertyNames. Once Owner.IsCreated is true, every wrapper
 * is built with the flag true. Otherwise only the class-name entry gets a flag, computed from the
 * owner's element state, and the rest use the one-argument wrapper.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using OSGeo.FDO.ClientServices;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Geometry;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    class DynamicObjectPropertyAttributesCollection : ObjectPropertyAttributesCollection, ICustomTypeDescriptor
    {

        /// <summary>
        /// Order list handed to PropertySorting.InsertProperty when placing descriptors; it holds
        /// the class-name, list-type and order names in that sequence.
        /// </summary>
        List<string> sortedPropertyNames;

        public DynamicObjectPropertyAttributesCollection(Property owner) : base(owner)
        {
            sortedPropertyNames = new List<string>(new string[] {
                                        PROP_CLASSNAME,
                                        PROP_LISTTYPE,
                                        PROP_ORDER});
        }

        /// <summary>
        /// The clone is bound to the same Owner, and CloneData copies this collection's values into
        /// it. The sort list is not copied but rebuilt by the constructor.
        /// </summary>
        public override object Clone()
        {
            DynamicObjectPropertyAttributesCollection dyPptAttr = new DynamicObjectPropertyAttributesCollection(Owner);
            CloneData(dyPptAttr);

            return dyPptAttr;
        }

        /// <summary>
        /// Returns false for every descriptor, so filterProperties keeps all of them.
        /// </summary>
        private bool isFiltered(PropertyDescriptor property)
        {
            // No filter
            return false;
        }

        #region ICustomTypeDescriptor Members

        /// <summary>
        /// Only the class-name descriptor gets an explicit flag: true when resetUsed() on the
        /// owner's ElementState returns nonzero. Owner must then be a PropertyDefinition or the
        /// cast throws. Every other descriptor gets the one-argument wrapper.
        /// </summary>
        private PropertyDescriptor ProcessReadOnlyAttribute(PropertyDescriptor preProcessProperty)
        {
            if (preProcessProperty.Name.Equals(PROP_CLASSNAME))
            {//If read only, should not be allowed to rename a property
                return new CustomizedPropertyDescriptor(preProcessProperty, 0 != ((PropertyDefinition)Owner).ElementState.resetUsed());
            }
            return new CustomizedPropertyDescriptor(preProcessProperty);
        }

        /// <summary>
        /// Filter out unsupported properties.
        /// </summary>
        /// <returns>return new filtered PropertyDescriptorCollection</returns>
        private PropertyDescriptorCollection filterProperties(
                PropertyDescriptorCollection properties)
        {
            // Filter (or prepare) properties here
            PropertyDescriptorCollection preProcessedProperties = new PropertyDescriptorCollection(new PropertyDescriptor[] { });
            CustomizedPropertyDescriptor pd = null;
            foreach (PropertyDescriptor propDescript in properties)
            {
                if (false == isFiltered(propDescript))
                {
                    // A created owner skips the class-name check entirely, and every descriptor is
                    // wrapped with the flag true.
                    if (Owner.IsCreated)
                    {
                        pd = new CustomizedPropertyDescriptor(propDescript, true);
                        PropertySorting.InsertProperty(preProcessedProperties, pd, sortedPropertyNames);
                    }
                    else
                    {
                        PropertySorting.InsertProperty(preProcessedProperties, ProcessReadOnlyAttribute(propDescript), sortedPropertyNames);

                    }
                }
            }

            // A new collection is returned and the input is left untouched; an empty input gives
            // an empty result.
            return preProcessedProperties;
        }

        #region ICustomTypeDescriptor Members

        /// <summary>
        /// Passing true as noCustomTypeDesc makes TypeDescriptor read the class's default metadata.
        /// Without it, TypeDescriptor would call back into this ICustomTypeDescriptor
        /// implementation and recurse.
        /// </summary>
        public string GetClassName()
        {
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

        public EventDescriptorCollection GetEvents(Attribute[] attributes)
        {
            return TypeDescriptor.GetEvents(this, attributes, true);
        }

        public EventDescriptorCollection GetEvents()
        {
            return TypeDescriptor.GetEvents(this, true);
        }

        /// <summary>
        /// Both GetProperties overloads go through the same filtering and sorting, so the grid sees
        /// one order whether or not it passes attribute filters.
        /// </summary>
        public PropertyDescriptorCollection GetProperties(Attribute[] attributes)
        {
            PropertyDescriptorCollection propDescriptorCollection =
                    TypeDescriptor.GetProperties(this, attributes, true);
            return filterProperties(propDescriptorCollection);
        }

        public PropertyDescriptorCollection GetProperties()
        {
            // Note this!
            // We must return properties sorted by the TypeConverter. Otherwise,
            // the propertyGrid selects the first property to be edit. If the first
            // item happens to be the '(Name)' it won't work which will raise 
            // confusion for the end-user.
            PropertyDescriptorCollection propDescriptorCollection =
                TypeDescriptor.GetProperties(this, true);
            return filterProperties(propDescriptorCollection);
        }

        /// <summary>
        /// Returning this tells the grid to read and write every descriptor's value on this
        /// collection itself.
        /// </summary>
        public object GetPropertyOwner(PropertyDescriptor pd)
        {
            return this;
        }
        #endregion
        #endregion
    }}
