/*
 * Provides property-grid support for choosing and configuring the list type of an object property.
 * There are three list-type classes (value, collection and ordered collection). Each holds an
 * owner ObjectPropertyAttributesCollection, an order and an identity property. ListTypeConvertor
 * turns the localized list-type label into a new instance of one of these classes, bound to the
 * owner being edited. DropDownObjectClassNameEditor fills the owner's ClassName choices with
 * "schema.class" names of non-feature classes in the same data store.
 * IdentityPropertyDropDownEditor then offers the data properties of the chosen class. The two
 * collection types publish their properties through ICustomTypeDescriptor, and each descriptor is
 * wrapped in a CustomizedPropertyDescriptor.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.ComponentModel;
using OSGeo.FDO.Schema;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// Gives the CustomTypeConverter base the localized ascending and descending labels and their
    /// OrderType values, for the Order drop-down.
    /// </summary>
    internal class OrderTypeTypeConverter : CustomTypeConverter
    {
        public OrderTypeTypeConverter()
        {
            customType = typeof(OrderType);
            // Labels and values are added in the same order, so each label sits at the same index
            // as the value it stands for.
            stringList = new List<String>();
            stringList.Add(LocalizedStrings.GetString("OrderType.Ascending"));
            stringList.Add(LocalizedStrings.GetString("OrderType.Descending"));
            valueList = new List<object>();
            valueList.Add(OrderType.OrderType_Ascending);
            valueList.Add(OrderType.OrderType_Descending);
        }

        public override bool compare(object object1, object object2)
        {
            // Both arguments are unboxed to OrderType, so a null argument throws
            // NullReferenceException.
            return (((OrderType)object1) == ((OrderType)object2));
        }
    }

    /// <summary>
    /// A class to contain all the attributes for value list for Object Property
    /// </summary>
    public class ValueListTypeForObjectProperty : IListTypeForObjectProperty, ICloneable
    {
        /// <summary>
        /// Read once at type initialization. ListTypeConvertor compares grid text against this
        /// field, ignoring case, to pick this list type. If two typeText values were equal, the
        /// earlier branch in ConvertFrom would always win.
        /// </summary>
        public static string typeText = LocalizedStrings.GetString("ListType.Value");

        private ObjectPropertyAttributesCollection owner;

        /// <summary>
        /// Overrides Clone
        /// </summary>
        /// <returns></returns>
        public object Clone()
        {
            // Shallow copy: the new instance shares the owner and the IdentityProperty object
            // reference, and takes a copy of the Order value.
            ValueListTypeForObjectProperty newCollection = new ValueListTypeForObjectProperty(owner);
            newCollection.IdentityProperty = IdentityProperty;
            newCollection.Order = Order;
            return newCollection;
        }

        /// <summary>
        /// Hidden from the grid. It links this list type back to the attribute collection of the
        /// object property, and the identity-property editor reads it.
        /// </summary>
        [Browsable(false)]
        public ObjectPropertyAttributesCollection Owner
        {
            get { return owner; }
            set { owner = value; }
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="owner"></param>
        public ValueListTypeForObjectProperty(ObjectPropertyAttributesCollection owner)
        {
            this.owner = owner;
        }

        /// <summary>
        /// Overrides TypeText
        /// </summary>
        [Browsable(false)]
        public string TypeText
        {
            get { return ValueListTypeForObjectProperty.typeText; }
        }

        public ObjectType GetListType()
        {
            // Marks this as the value kind, the one list type for which
            // IdentityPropertyDropDownEditor offers no choices.
            return ObjectType.ObjectType_Value;
        }

        private OrderType order;
        /// <summary>
        /// Order and IdentityProperty are kept so Clone can carry them, but both are hidden for the
        /// value list type.
        /// </summary>
        [Browsable(false)]
        public OrderType Order
        {
            get { return order; }
            set { order = value; }
        }

        private DataPropertyDefinition identityPropertys;
        [Browsable(false)]
        public DataPropertyDefinition IdentityProperty
        {
            get { return identityPropertys; }
            set { identityPropertys = value; }
        }

    }

    /// <summary>
    /// Drop-down converter for IdentityProperty. It lists the data properties of the class named in
    /// the owner's ClassName and converts between such a property and its name.
    /// </summary>
    internal class IdentityPropertyDropDownEditor : TypeConverter
    {
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override StandardValuesCollection
               GetStandardValues(ITypeDescriptorContext context)
        {
            // Value lists have no identity property to choose; returning null means the grid shows
            // no standard values.
            if (context.Instance is ValueListTypeForObjectProperty)
            {
                return null;
            }

            List<DataPropertyDefinition> objectPropertys = new List<DataPropertyDefinition>();
            // A leading null entry lets the user clear the selection; ConvertTo shows it as an
            // empty string.
            objectPropertys.Add(null);

            ObjectPropertyAttributesCollection owner;
            // Only the two collection list types carry an editable identity property; any other
            // instance gets no list.
            if (context.Instance is CollectionListyTypeForObjectProperty)
            {
                owner = (context.Instance as CollectionListyTypeForObjectProperty).Owner;
            }
            else if (context.Instance is OrderedCollectionListTypeForObjectProperty)
            {
                owner = (context.Instance as OrderedCollectionListTypeForObjectProperty).Owner;
            }
            else
            {
                return null;
            }

            Property propertyInEditing = owner.Owner;

            ClassDefinition objectClassDefinition = (ClassDefinition)(propertyInEditing.WeakParent as FeatureClass);

            // Comparing against "" while ignoring case is just an emptiness test. With no class
            // name chosen, the list holds only the null entry.
            if (owner.ClassName != null && string.Compare(owner.ClassName, "", true) != 0)
            {
                // The named class must exist; if GetAssociatedClass returned null, reading its
                // Properties would throw NullReferenceException.
                FeatureClass associatedClassDefinition = GetAssociatedClass(owner);
                foreach (PropertyDefinition pd in ((ClassDefinition)associatedClassDefinition).Properties)
                {
                    // Only DataPropertyDefinition members are offered; every other property kind
                    // of the associated class is skipped.
                    if (pd is DataPropertyDefinition)
                    {
                        objectPropertys.Add(pd as DataPropertyDefinition);
                    }
                }
            }

            return new StandardValuesCollection(objectPropertys.ToArray());
        }

        private static FeatureClass GetAssociatedClass(ObjectPropertyAttributesCollection objAttributes)
        {
            // Splits on the first dot only. "S1.Parcel" gives schema "S1" and class "Parcel", and
            // "S1.A.B" gives "S1" and "A.B". A name with no dot, or one starting with a dot, is
            // passed whole with an empty schema name.
            int index = objAttributes.ClassName.IndexOf('.');
            string schemaName = "";
            string className = objAttributes.ClassName;
            if (index > 0)
            {
                schemaName = objAttributes.ClassName.Substring(0, index);
                className = objAttributes.ClassName.Substring(index + 1);
            }

            // WeakParent.Parent.Parent climbs from the edited property to its class, then its
            // schema, then the data store. DropDownObjectClassNameEditor casts the same chain to
            // DataStore.
            FeatureClass associatedClassDefinition = FeatureClass.LocateClass(objAttributes.Owner.WeakParent.Parent.Parent, schemaName, className);

            return associatedClassDefinition;
        }

        public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
        {
            if (destinationType == typeof(string))
            { return true; }
            return base.CanConvertTo(context, destinationType);
        }

        public override object ConvertTo
           (ITypeDescriptorContext context, System.Globalization.CultureInfo culture,
            object value, Type destinationType)
        {
            // A null value is the cleared entry and is shown as an empty string, matching the
            // leading null in GetStandardValues.
            if (value == null)
            {
                return "";
            }
            if (destinationType == typeof(string) &&
               value is DataPropertyDefinition)
            {
                // Only the name is displayed; ConvertFrom reverses this by looking the name up in
                // the associated class.
                return (value as DataPropertyDefinition).Name;
            }
            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            if (sourceType == typeof(string))
            { return true; }
            return base.CanConvertFrom(context, sourceType);
        }
        public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            if (value is string)
            {
                try
                {
                    Property owner;
                    // These type checks allow only the two collection list types to have text
                    // resolved; any other instance returns null.
                    if (context.Instance is CollectionListyTypeForObjectProperty)
                    {
                        owner = (context.Instance as CollectionListyTypeForObjectProperty).Owner.Owner;
                    }
                    else if (context.Instance is OrderedCollectionListTypeForObjectProperty)
                    {
                        owner = (context.Instance as OrderedCollectionListTypeForObjectProperty).Owner.Owner;
                    }
                    else
                    {
                        return null;
                    }
                    // Empty text maps back to the null entry and clears the identity property.
                    if (value == null || string.Compare(value as string, "", true) == 0)
                    {
                        return null;
                    }
                    ObjectPropertyAttributesCollection objAttributes;
                    if (context.Instance is CollectionListyTypeForObjectProperty)
                    {
                        objAttributes = (context.Instance as CollectionListyTypeForObjectProperty).Owner;
                    }
                    else if (context.Instance is OrderedCollectionListTypeForObjectProperty)
                    {
                        objAttributes = (context.Instance as OrderedCollectionListTypeForObjectProperty).Owner;
                    }
                    else
                    {
                        return null;
                    }
                    if (objAttributes.ClassName != null && string.Compare(objAttributes.ClassName, "", true) != 0)
                    {
                        ClassDefinition associatedClassDefinition = (ClassDefinition)GetAssociatedClass(objAttributes);
                        // The class's property collection is indexed by name. The text normally
                        // comes from the drop-down that GetStandardValues built from this same
                        // class.
                        return associatedClassDefinition.Properties[value as string];
                    }


                }
                catch (Exception exception)
                {
                    // A failure, such as a class that cannot be located, is reported through
                    // GMErrorHandler instead of being thrown to the grid, and control falls
                    // through to return null.
                    GMErrorHandler.Instance().HandleException(this, exception);
                }

            }

            // Reached for non-string input, an empty ClassName, or after a handled exception.
            return null;
        }
    }

    /// <summary>
    /// A class to contain all the attributes for collection list for Object Property
    /// </summary>
    public class CollectionListyTypeForObjectProperty : IListTypeForObjectProperty, ICloneable, ICustomTypeDescriptor
    {
        /// <summary>
        /// Localized label that ListTypeConvertor matches to create this list type.
        /// </summary>
        public static string typeText = LocalizedStrings.GetString("ListType.Collection");

        private ObjectPropertyAttributesCollection owner;

        /// <summary>
        /// Overrides Clone
        /// </summary>
        /// <returns></returns>
        public object Clone()
        {
            // Shallow copy: owner and IdentityProperty references are shared, and Order is copied
            // by value.
            CollectionListyTypeForObjectProperty newCollection = new CollectionListyTypeForObjectProperty(owner);
            newCollection.IdentityProperty = IdentityProperty;
            newCollection.Order = Order;
            return newCollection;
        }

        [Browsable(false)]
        public ObjectPropertyAttributesCollection Owner
        {
            // Set through ListTypeConvertor when the instance is created.
            // IdentityPropertyDropDownEditor reads it to find the class whose data properties it
            // offers.
            get { return owner; }
            set { owner = value; }
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="owner"></param>
        public CollectionListyTypeForObjectProperty(ObjectPropertyAttributesCollection owner)
        {
            this.owner = owner;
        }

        /// <summary>
        /// Overrides TypeText
        /// </summary>
        [Browsable(false)]
        public string TypeText
        {
            get
            {
                return CollectionListyTypeForObjectProperty.typeText;
            }
        }

        public ObjectType GetListType()
        {
            // Marks this as the unordered collection kind, distinct from the value and ordered
            // collection list types.
            return ObjectType.ObjectType_Collection;
        }

        private OrderType order;
        [Browsable(false)]
        public OrderType Order
        {
            get { return order; }
            set { order = value; }
        }

        private DataPropertyDefinition identityPropertys;
        /// <summary>
        /// Shown in the grid through IdentityPropertyDropDownEditor, whose choices depend on this
        /// object's Owner.
        /// </summary>
        [TypeConverter(typeof(IdentityPropertyDropDownEditor))]
        [Browsable(true)]
        public DataPropertyDefinition IdentityProperty
        {
            get { return identityPropertys; }
            set { identityPropertys = value; }
        }

        #region ICustomTypeDescriptor Member

        /// <summary>
        /// Filter properties based on defined requirements.
        /// </summary>
        /// <param name="properties"></param>
        /// <returns></returns>
        private PropertyDescriptorCollection filterProperties(PropertyDescriptorCollection properties)
        {
            // Builds a new collection on each call. No descriptor is dropped; each one is wrapped
            // in a CustomizedPropertyDescriptor, in the order the base lookup returned them.
            PropertyDescriptorCollection newColls = new PropertyDescriptorCollection(new PropertyDescriptor[] { });

            foreach (PropertyDescriptor pro in properties)
            {
                newColls.Add(new CustomizedPropertyDescriptor(pro));
            }
            return newColls;
        }


        /// <summary>
        /// Get the class name of current object.
        /// </summary>
        /// <returns></returns>
        public string GetClassName()
        {
            // Passing true for noCustomTypeDesc makes TypeDescriptor ignore this class's own
            // ICustomTypeDescriptor, which would otherwise call back into these methods without
            // end.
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
            // TypeDescriptor applies the attribute filter before wrapping. When the caller filters
            // on BrowsableAttribute.Yes, the members marked Browsable(false) drop out here.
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
            // Descriptors read and write values on this same object.
            return this;
        }

        #endregion

    }

    /// <summary>
    /// A class to contain all the attributes for Ordered collection list for Object Property
    /// </summary>
    public class OrderedCollectionListTypeForObjectProperty : IListTypeForObjectProperty, ICloneable, ICustomTypeDescriptor
    {
        /// <summary>
        /// Localized label that ListTypeConvertor matches to create the ordered collection list
        /// type.
        /// </summary>
        public static string typeText = LocalizedStrings.GetString("ListType.OrderedCollection");

        private ObjectPropertyAttributesCollection owner;

        /// <summary>
        /// Overrides Clone
        /// </summary>
        /// <returns></returns>
        public object Clone()
        {
            // Shallow copy, like the other list types: shared owner and IdentityProperty, copied
            // Order.
            OrderedCollectionListTypeForObjectProperty newCollection = new OrderedCollectionListTypeForObjectProperty(owner);
            newCollection.IdentityProperty = IdentityProperty;
            newCollection.Order = Order;
            return newCollection;
        }

        [Browsable(false)]
        public ObjectPropertyAttributesCollection Owner
        {
            get { return owner; }
            set { owner = value; }
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="owner"></param>
        public OrderedCollectionListTypeForObjectProperty(ObjectPropertyAttributesCollection owner)
        {
            this.owner = owner;
        }

        /// <summary>
        /// Overrides TypeText
        /// </summary>
        [Browsable(false)]
        public string TypeText
        {
            get
            {
                return OrderedCollectionListTypeForObjectProperty.typeText;
            }
        }

        public ObjectType GetListType()
        {
            // Marks this as the ordered collection kind, the only list type whose Order is shown
            // in the grid.
            return ObjectType.ObjectType_OrderedCollection;
        }


        private OrderType order;
        /// <summary>
        /// Only this list type shows Order, using the localized labels from OrderTypeTypeConverter.
        /// </summary>
        [TypeConverter(typeof(OrderTypeTypeConverter))]
        [Browsable(true)]
        public OrderType Order
        {
            get { return order; }
            set { order = value; }
        }

        private DataPropertyDefinition identityPropertys;
        [TypeConverter(typeof(IdentityPropertyDropDownEditor))]
        [Browsable(true)]
        public DataPropertyDefinition IdentityProperty
        {
            get { return identityPropertys; }
            set { identityPropertys = value; }
        }

        #region ICustomTypeDescriptor Member

        /// <summary>
        /// Filter properties based on defined requirements.
        /// </summary>
        /// <param name="properties"></param>
        /// <returns></returns>
        private PropertyDescriptorCollection filterProperties(PropertyDescriptorCollection properties)
        {
            // Same pass-through wrapping as the collection list type; nothing is removed.
            PropertyDescriptorCollection newColls = new PropertyDescriptorCollection(new PropertyDescriptor[] { });

            foreach (PropertyDescriptor pro in properties)
            {
                newColls.Add(new CustomizedPropertyDescriptor(pro));
            }
            return newColls;
        }


        /// <summary>
        /// Get the class name of current object.
        /// </summary>
        /// <returns></returns>
        public string GetClassName()
        {
            // The true argument keeps TypeDescriptor from calling back into this
            // ICustomTypeDescriptor.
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
            // Browsable filtering by TypeDescriptor happens before the wrapping step.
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
            // Property values live on this object itself.
            return this;
        }

        #endregion
    }

    /// <summary>
    /// Listtype Convertor for Object Property
    /// </summary>
    public class ListTypeConvertor : ExpandableObjectConverter
    {
        public override StandardValuesCollection
               GetStandardValues(ITypeDescriptorContext context)
        {
            // context.Instance is the attribute collection being edited. If it is any other
            // object, the cast yields null and the new list types get a null owner.
            ObjectPropertyAttributesCollection ownerCollection = context.Instance as ObjectPropertyAttributesCollection;
            // New instances on every call, each bound to the current owner, with the default Order
            // and a null IdentityProperty.
            return new StandardValuesCollection(new IListTypeForObjectProperty[] {
            new ValueListTypeForObjectProperty(ownerCollection),
            new CollectionListyTypeForObjectProperty(ownerCollection),
            new OrderedCollectionListTypeForObjectProperty (ownerCollection)
            });
        }

        public override bool GetStandardValuesSupported
               (ITypeDescriptorContext context)
        {
            return true;
        }

        public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
        {
            if (destinationType == typeof(IListTypeForObjectProperty))
            { return true; }
            return base.CanConvertTo(context, destinationType);
        }

        public override object ConvertTo
           (ITypeDescriptorContext context, System.Globalization.CultureInfo culture,
            object value, Type destinationType)
        {
            if (destinationType == typeof(string) &&
               value is IListTypeForObjectProperty)
            {
                // The grid shows the localized TypeText, which ConvertFrom matches back to a list
                // type.
                return (value as IListTypeForObjectProperty).TypeText;
            }
            return base.ConvertTo(context, culture, value, destinationType);
        }

        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            if (sourceType == typeof(string))
            { return true; }
            return base.CanConvertFrom(context, sourceType);
        }
        public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
        {
            if (value is string)
            {
                try
                {
                    ObjectPropertyAttributesCollection ownerCollection = context.Instance as ObjectPropertyAttributesCollection;
                    // Compares the text with each typeText in turn, ignoring case. A match returns
                    // a new instance, so switching list type discards any earlier Order or
                    // IdentityProperty choice.
                    if (string.Compare(value as string, ValueListTypeForObjectProperty.typeText, true) == 0)
                    {
                        return new ValueListTypeForObjectProperty(ownerCollection);
                    }
                    else if (string.Compare(value as string, CollectionListyTypeForObjectProperty.typeText, true) == 0)
                    {
                        return new CollectionListyTypeForObjectProperty(ownerCollection);
                    }
                    else if (string.Compare(value as string, OrderedCollectionListTypeForObjectProperty.typeText, true) == 0)
                    {
                        return new OrderedCollectionListTypeForObjectProperty(ownerCollection);
                    }
                }
                catch
                {
                    // Any exception raised while matching is rethrown as an ArgumentException.
                    throw new ArgumentException("Should never be triggered.");
                }
            }
            // Non-string input, and text that matches no list type, go to the base converter.
            return base.ConvertFrom(context, culture, value);
        }
    }

    /// <summary>
    /// Offers the qualified names of the classes in the same data store that an object property can
    /// refer to.
    /// </summary>
    internal class DropDownObjectClassNameEditor : CustomTypeConverter
    {
        public DropDownObjectClassNameEditor()
        {
            customType = typeof(String);
        }

        public override void initializeListFromContext(ITypeDescriptorContext context)
        {
            // Both lists are rebuilt from scratch on each call so they follow the current schemas.
            stringList = new List<string>();
            valueList = new List<object>();
            DataStore ds = (context.Instance as ObjectPropertyAttributesCollection).Owner.WeakParent.Parent.Parent as DataStore;
            FeatureClass objCls = (context.Instance as ObjectPropertyAttributesCollection).Owner.WeakParent as FeatureClass;

            // Expects every child of the data store to be a Schema and every child of a schema to
            // be a FeatureClass; any other item makes these casts throw InvalidCastException.
            foreach (Item item in ds.Children)
            {
                Schema schema = (Schema)item;
                foreach (Item subitem in schema.Children)
                {
                    FeatureClass cls = (FeatureClass)subitem;
                    // Skips the class that owns the edited property, compared by "schema.class"
                    // name, and any class of type ClassType_FeatureClass. Example: the edited
                    // property is on S1.Roads, and the store has S1.Roads, S1.Parcel (a feature
                    // class) and S2.Tag (a plain class). Only "S2.Tag" is listed.
                    if (objCls.Parent.Name + "." + objCls.Name != schema.Name + "." + cls.Name &&
                        cls.Type != OSGeo.FDO.Schema.ClassType.ClassType_FeatureClass)
                    {
                        // Label and value are the same qualified name, which
                        // IdentityPropertyDropDownEditor later splits on its first dot.
                        String qualifiedClassName = schema.Name + "." + cls.Name;
                        this.stringList.Add(qualifiedClassName);
                        this.valueList.Add(qualifiedClassName);
                    }

                }
            }
        }

        public override StandardValuesCollection
                GetStandardValues(ITypeDescriptorContext context)
        {
            // Rebuilds the list before returning it, so each time the drop-down opens it reflects
            // the current schema contents.
            initializeListFromContext(context);
            return new StandardValuesCollection(valueList.ToArray());
        }
    }
}
