using System;
using System.Collections.Generic;
using System.ComponentModel;
using OSGeo.FDO.Schema;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// Geometry attribute set whose visible and read-only properties depend on the provider's
    /// capabilities and on whether the owning property already exists.
    /// </summary>
    class DynamicGeometryPropertyAttributeCollection : GeometryPropertyAttributesCollection, ICustomTypeDescriptor
    {
        private Property _owner;

        public DynamicGeometryPropertyAttributeCollection(Property owner)
        {
            _owner = owner;
        }

        public override object Clone()
        {
            DynamicGeometryPropertyAttributeCollection collection = new DynamicGeometryPropertyAttributeCollection(_owner);
            // The new object shares the same owner; cloneData then copies the attribute values.
            cloneData(collection);
            return collection;
        }

        /// <summary>
        /// Judge whether the current property will be filtered or not.
        /// </summary>
        /// <param name="property"></param>
        /// <returns></returns>
        private bool isFiltered(PropertyDescriptor property)
        {
            if ((SchemaEditorForm.ProviderCapabilities.Dimensionalities & (int)OSGeo.FDO.Geometry.Dimensionality.Dimensionality_Z) == 0
                && property.Name.Equals(PROP_HASELEV))
            {
                return true;
            }
            else if ((SchemaEditorForm.ProviderCapabilities.Dimensionalities & (int)OSGeo.FDO.Geometry.Dimensionality.Dimensionality_M) == 0
                && property.Name.Equals(PROP_HASMEASURE))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Filter properties based on defined requirements.
        /// </summary>
        /// <param name="properties"></param>
        /// <returns></returns>
        private PropertyDescriptorCollection filterProperties(PropertyDescriptorCollection properties)
        {
            PropertyDescriptorCollection newColls = new PropertyDescriptorCollection(new PropertyDescriptor[] { });

            CustomizedPropertyDescriptor cpd;
            foreach (PropertyDescriptor pro in properties)
            {
                if (isFiltered(pro))
                {
                    continue;
                }

                // For providers other than Sdf and Sqlite, once the property exists everything
                // except elevation and measure becomes read-only, while those two stay editable.
                // For Sdf and Sqlite, once the property exists every field becomes read-only.
                if (SchemaEditorForm.ProviderType != SchemaEditorForm.FdoProviderType.Sdf &&
                    SchemaEditorForm.ProviderType != SchemaEditorForm.FdoProviderType.Sqlite)
                {
                    if (!(pro.Name.Equals(PROP_HASELEV) ||
                          pro.Name.Equals(PROP_HASMEASURE)) &&
                        _owner.IsCreated)
                    {
                        cpd = new CustomizedPropertyDescriptor(pro, true);
                        PropertySorting.InsertProperty(newColls, cpd, sortedPropertyNames);
                        continue;
                    }
                }
                else if (_owner.IsCreated)
                {
                    cpd = new CustomizedPropertyDescriptor(pro, true);
                    PropertySorting.InsertProperty(newColls, cpd, sortedPropertyNames);
                    continue;
                }

                // Properties that have not been created yet stay fully editable.
                PropertySorting.InsertProperty(newColls, new CustomizedPropertyDescriptor(pro), sortedPropertyNames);
            }
            return newColls;
        }

        /// <summary>
        /// The display order used by PropertySorting.InsertProperty.
        /// </summary>
        private List<String> sortedPropertyNames = new List<string>(
            new string[] { 
                PROP_GEOMTYPE,
                PROP_HASELEV,
                PROP_HASMEASURE,
                PROP_SPATIALCONTEXT
            });

        #region ICustomTypeDescriptor Member

        /// <summary>
        /// Get the class name of current object.
        /// </summary>
        /// <returns></returns>
        public string GetClassName()
        {
            return TypeDescriptor.GetClassName(this, true);
        }

        public AttributeCollection GetAttributes()
        {
            return TypeDescriptor.GetAttributes(this, true);
        }

        /// <summary>
        /// Get the component name of current object.
        /// </summary>
        /// <returns></returns>
        public string GetComponentName()
        {
            return TypeDescriptor.GetComponentName(this, true);
        }

        /// <summary>
        /// Get the type converter of current object.
        /// </summary>
        /// <returns></returns>
        public TypeConverter GetConverter()
        {
            return TypeDescriptor.GetConverter(this, true);
        }

        /// <summary>
        /// Get the default event of current object.
        /// </summary>
        /// <returns></returns>
        public EventDescriptor GetDefaultEvent()
        {
            return TypeDescriptor.GetDefaultEvent(this, true);
        }

        /// <summary>
        /// Identify a component property should be raised. 
        /// </summary>
        /// <returns></returns>
        public PropertyDescriptor GetDefaultProperty()
        {
            return TypeDescriptor.GetDefaultProperty(this, true);
        }

        /// <summary>
        /// Get an editor based on the edit type.
        /// </summary>
        /// <param name="editorBaseType"></param>
        /// <returns></returns>
        public object GetEditor(Type editorBaseType)
        {
            return TypeDescriptor.GetEditor(this, editorBaseType, true);
        }

        /// <summary>
        /// Provide component's event mapping through providing filter attributes.
        /// </summary>
        /// <param name="attributes"></param>
        /// <returns></returns>
        public EventDescriptorCollection GetEvents(Attribute[] attributes)
        {
            return TypeDescriptor.GetEvents(this, attributes, true);
        }

        /// <summary>
        /// Get the collection of events.
        /// </summary>
        /// <returns></returns>
        public EventDescriptorCollection GetEvents()
        {
            return TypeDescriptor.GetEvents(this, true);
        }

        /// <summary>
        /// Get the collection of properties.
        /// </summary>
        /// <param name="attributes"></param>
        /// <returns></returns>
        public PropertyDescriptorCollection GetProperties(Attribute[] attributes)
        {
            PropertyDescriptorCollection properties =
                TypeDescriptor.GetProperties(this, attributes, true);

            return filterProperties(properties);
        }

        /// <summary>
        /// Get the collection of properties.
        /// </summary>
        /// <returns></returns>
        public PropertyDescriptorCollection GetProperties()
        {
            PropertyDescriptorCollection properties =
                TypeDescriptor.GetProperties(this, true);

            return filterProperties(properties);
        }

        /// <summary>
        /// The target object which should be inspected for properties.
        /// </summary>
        /// <param name="pd"></param>
        /// <returns></returns>
        public object GetPropertyOwner(PropertyDescriptor pd)
        {
            return this;
        }

        #endregion
    }

}
