/*
 * Holds the attributes of an object property shown in the property grid: the class it refers to,
 * its list type, its order and its identity property. Only the class name and the list-type object
 * are stored here. Order and IdentityProperty are read and written through the current list type.
 * Setting ListTypeCode swaps in a new list-type object, and setting ClassName clears the identity
 * property. Clone builds a new collection with the same owner, the same class name and a clone of
 * the list type.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;

using OSGeo.FDO.Schema;
using Autodesk.GeoSpatialManager.Util;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class ObjectPropertyAttributesCollection : PropertyAttributesCollection,
        System.ICloneable
    {
        /// <summary>
        /// Attribute names stored as strings. They are static fields rather than constants.
        /// </summary>
        public static string PROP_CLASSNAME = "ClassName";
        public static string PROP_LISTTYPE = "ListType";
        public static string PROP_ORDER = "Order";

        public virtual object Clone()
        {
            // The clone shares the original's Owner reference.
            ObjectPropertyAttributesCollection clone = new ObjectPropertyAttributesCollection(this.Owner);
            CloneData(clone);
            return clone;
        }

        protected void CloneData(ObjectPropertyAttributesCollection clone)
        {
            // string.Clone returns the same instance, which is harmless because strings are
            // immutable.
            clone.ClassName = (string)this.ClassName.Clone();
            clone.ListType = (IListTypeForObjectProperty)this.ListType.Clone();
        }

        /// <summary>
        /// Supplies the drop-down list of class names. The list starts with an empty entry,
        /// followed by "schema.class" for every class in the owning data store that is not a
        /// feature class. For example, schema S with feature class Road and a non-feature class
        /// Addr yields "", "S.Addr". context.Instance must be this collection type, and the item
        /// three levels up from Owner.WeakParent must be a DataStore; otherwise a null dereference
        /// follows.
        /// </summary>
        private class DropDownClassNameEditor : TypeConverter
        {
            public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
            {
                return true;
            }

            public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
            {
                List<string> values = new List<string>();
                values.Add("");

                ObjectPropertyAttributesCollection op = context.Instance as ObjectPropertyAttributesCollection;
                DataStore store = op.Owner.WeakParent.Parent.Parent as DataStore;

                FeatureSchemaCollection coss = (FeatureSchemaCollection)store;
                foreach (FeatureSchema cos in coss)
                {
                    string name = cos.Name;
                    foreach (ClassDefinition classDef in cos.Classes)
                    {
                        if (classDef.ClassType != ClassType.ClassType_FeatureClass)
                            values.Add(name + "." + classDef.Name);
                    }
                }

                return new StandardValuesCollection(values.ToArray());
            }
        }

        private string className = "";

        IListTypeForObjectProperty listType;

        /// <summary>
        /// Protected, so instances are made inside this class (as Clone does) or by subclasses.
        /// Every new instance starts with a value list type.
        /// </summary>
        protected ObjectPropertyAttributesCollection(Property owner)
        {
            _owner = owner;
            listType = new ValueListTypeForObjectProperty(this);
        }

        private Property _owner;
        /// <summary>
        /// The 'owner' - the property we should be decorating
        /// </summary>
        [Browsable(false)]
        public Property Owner
        {
            get { return _owner; }
            set { _owner = value; }
        }

        /// <summary>
        /// The class name of the property
        /// </summary>
        [TypeConverterAttribute(typeof(DropDownObjectClassNameEditor)),]
        public string ClassName
        {
            get
            {
                return className;
            }
            set
            {
                className = value;
                // Runs on every set, even when the same name is assigned again, and clears the
                // identity property through the current list type.
                IdentityProperty = null;
            }
        }


        /// <summary>
        /// The type of the property's data
        /// </summary>
        [TypeConverter(typeof(ListTypeConvertor))]
        public IListTypeForObjectProperty ListType
        {
            get
            {
                return listType;
            }
            set
            {
                listType = value;
            }
        }

        [Browsable(false)]
        public ObjectType ListTypeCode
        {
            get
            {
                return ListType.GetListType();
            }
            set
            {
                // Each of the three recognised codes creates a new list-type object. Any other
                // code leaves ListType unchanged.
                switch (value)
                {
                    case ObjectType.ObjectType_Value:
                        ListType = new ValueListTypeForObjectProperty(this);
                        break;
                    case ObjectType.ObjectType_Collection:
                        ListType = new CollectionListyTypeForObjectProperty(this);
                        break;
                    case ObjectType.ObjectType_OrderedCollection:
                        ListType = new OrderedCollectionListTypeForObjectProperty(this);
                        break;
                }
            }
        }

        [Browsable(false)]
        public OrderType Order
        {
            get
            {
                // Not stored here; it always reflects the current ListType, so it changes whenever
                // ListType is replaced.
                return ListType.Order;
            }
            set
            {
                ListType.Order = value;
            }
        }

        [Browsable(false)]
        public DataPropertyDefinition IdentityProperty
        {
            get
            {
                return ListType.IdentityProperty;
            }
            set
            {
                ListType.IdentityProperty = value;
            }
        }
    }
}
