/*
 * Holds the physical mapping settings of a property: column name, referenced class name, prefix
 * removal, property type and a changed flag. Subclasses add fields for the Oracle, MySql and
 * SqlServer providers. GetDefaultPropertyPhysicalSettings picks the subclass from
 * SchemaEditorForm.ProviderType, and CopyFrom picks the copy constructor from the runtime type, so
 * a copy keeps its subclass. The == operator compares values, but only between objects of the same
 * runtime type and only on a per-type set of fields, while Equals and GetHashCode keep object
 * identity. PropertyPhysicalSettingsCollection stores the settings in a typed list.
 */
using System;
using System.Collections;
using System.Collections.Generic;

using OSGeo.FDO.ClientServices;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Geometry;
namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class PropertyPhysicalSettings
    {
        /// <summary>
        /// Column and referenced class names start empty rather than null, so two fresh instances
        /// compare equal on them under ==.
        /// </summary>
        protected string columnName = "";
        protected bool removePrefix;
        protected string objectReferencedClassName = "";
        protected PropertyType propertyType;
        protected bool isPhysicalMappingChanged;
        #region Properties

        public PropertyPhysicalSettings()
        {
        }
        /// <summary>
        /// Copies every base field, including PropertyType and the changed flag, neither of which
        /// == looks at.
        /// </summary>
        public PropertyPhysicalSettings(PropertyPhysicalSettings value)
        {
            this.isPhysicalMappingChanged = value.isPhysicalMappingChanged;
            this.columnName = value.columnName;          
            this.propertyType = value.propertyType;
            this.objectReferencedClassName = value.objectReferencedClassName;
            this.removePrefix = value.removePrefix;
            this.isPhysicalMappingChanged = value.isPhysicalMappingChanged;
            
        }

        public string ColumnName
        {
            get
            {
                return this.columnName;
            }
            set
            {
                this.columnName = value;
            }
        }

        public string ObjectReferencedClassName
        {
            get
            {
                return this.objectReferencedClassName;
            }
            set
            {
                this.objectReferencedClassName = value;
            }
        }

        public bool RemovePrefix
        {
            get
            {
                return this.removePrefix;
            }
            set
            {
                this.removePrefix = value;
            }
        }

        public PropertyType PropertyType
        {
            get
            {
                return propertyType;
            }
            set
            {
                propertyType = value;
            }
        }

        public bool IsPhysicalMappingChanged
        {
            get
            {
                return isPhysicalMappingChanged;
            }
            set
            {
                isPhysicalMappingChanged = value;
            }
        }

        #endregion


        /// <summary>
        /// The three subclasses are siblings, so the order of the checks does not matter, and any
        /// other runtime type is copied as a plain base object. A null argument falls through to
        /// the base copy constructor, which throws NullReferenceException.
        /// </summary>
        public static PropertyPhysicalSettings CopyFrom(PropertyPhysicalSettings from)
        {
            PropertyPhysicalSettings to;

            if (from is PropertyPhysicalSettings4Oracle)
                to = new PropertyPhysicalSettings4Oracle(from as PropertyPhysicalSettings4Oracle);
            else if (from is PropertyPhysicalSettings4MySql)
                to = new PropertyPhysicalSettings4MySql(from as PropertyPhysicalSettings4MySql);
            else if (from is PropertyPhysicalSettings4SqlServer)
                to = new PropertyPhysicalSettings4SqlServer(from as PropertyPhysicalSettings4SqlServer);
            else
                to = new PropertyPhysicalSettings(from);

            return to;
        }

        /// <summary>
        /// Both sides are cast to object for the null test so that the test does not call this
        /// operator again. After the identity and null checks, objects of different runtime types
        /// are never equal: a base instance and an Oracle instance with the same column name
        /// compare unequal.
        /// </summary>
        public static bool operator ==(PropertyPhysicalSettings left, PropertyPhysicalSettings right)
        {
            // If both are null, or both are same instance, return true.
            if (object.ReferenceEquals(left, right))
            {
                return true;
            }
            // If one is null, but not both, return false.
            if (((object)left == null) || ((object)right == null))
            {
                return false;
            }
           if( left.GetType() != right.GetType())
           {
               return false;              
           } 
            // Oracle settings are compared on the three base fields only: column name, referenced
            // class name and RemovePrefix.
            if (left is PropertyPhysicalSettings4Oracle)
            {
                PropertyPhysicalSettings4Oracle leftOracle = ((PropertyPhysicalSettings4Oracle)left);
                PropertyPhysicalSettings4Oracle rightOracle = ((PropertyPhysicalSettings4Oracle)right);
                return (leftOracle.ColumnName == rightOracle.ColumnName &&
                        leftOracle.ObjectReferencedClassName == rightOracle.ObjectReferencedClassName &&
                        leftOracle.RemovePrefix == rightOracle.RemovePrefix);
            }
            else if (left is PropertyPhysicalSettings4MySql)
            {
                // MySql adds ColumnType and ContentType to the three base fields.
                PropertyPhysicalSettings4MySql leftMySql = ((PropertyPhysicalSettings4MySql)left);
                PropertyPhysicalSettings4MySql rightMySql = ((PropertyPhysicalSettings4MySql)right);
                return (leftMySql.ColumnName == rightMySql.ColumnName &&
                        leftMySql.ColumnType == rightMySql.ColumnType &&
                        leftMySql.ContentType == rightMySql.ContentType &&
                        leftMySql.ObjectReferencedClassName == rightMySql.ObjectReferencedClassName &&
                        leftMySql.RemovePrefix == rightMySql.RemovePrefix);
            }
            else if (left is PropertyPhysicalSettings4SqlServer)
            {
                // SqlServer adds column type, content type, GloballyUnique and both identity
                // values. For example, two settings differing only in IdentitySeed, 1 against 100,
                // compare unequal.
                PropertyPhysicalSettings4SqlServer leftSqlServer = ((PropertyPhysicalSettings4SqlServer)left);
                PropertyPhysicalSettings4SqlServer rightSqlServer = ((PropertyPhysicalSettings4SqlServer)right);
                return (leftSqlServer.ColumnName == rightSqlServer.ColumnName &&
                        leftSqlServer.ColumnType == rightSqlServer.ColumnType &&
                        leftSqlServer.ContentType == rightSqlServer.ContentType &&
                        leftSqlServer.GloballyUnique == rightSqlServer.GloballyUnique &&
                        leftSqlServer.IdentityIncrement == rightSqlServer.IdentityIncrement &&
                        leftSqlServer.IdentitySeed == rightSqlServer.IdentitySeed &&
                        leftSqlServer.ObjectReferencedClassName == rightSqlServer.ObjectReferencedClassName &&
                        leftSqlServer.RemovePrefix == rightSqlServer.RemovePrefix);
            }
            else
            {
                // PropertyType and IsPhysicalMappingChanged take no part here, so two base
                // settings with column "ID" that differ only in PropertyType are equal.
                return (left.ColumnName == right.ColumnName &&
                        left.ObjectReferencedClassName == right.ObjectReferencedClassName &&
                        left.RemovePrefix == right.RemovePrefix);
                
            }
        }

        /// <summary>
        /// Defined as the negation of ==, so it follows the same type and field rules.
        /// </summary>
        public static bool operator !=(PropertyPhysicalSettings left, PropertyPhysicalSettings right)
        {
            return !(left == right);
        }

        // Override the Object.GetHashCode() method:
        public override int GetHashCode()
        {
            // Uses object's identity hash, which matches Equals but not ==; a dictionary or hash
            // set therefore keys these by instance, not by value.
            return base.GetHashCode();
        }


        // Override the Object.Equals(object) method:
        public override bool Equals(object obj)
        {
            // Identity equality from object, so Equals can be false where == is true. Lookups such
            // as the collection's IndexOf go through Equals.
            return base.Equals(obj);
        }

        /// <summary>
        /// Returns a fresh instance with default values that matches the current provider type; any
        /// provider outside the three listed gets the base class.
        /// </summary>
        public static PropertyPhysicalSettings GetDefaultPropertyPhysicalSettings()
        {
            switch (SchemaEditorForm.ProviderType)
            {
                case SchemaEditorForm.FdoProviderType.Oracle:
                    {
                        return new PropertyPhysicalSettings4Oracle();
                    }
                case SchemaEditorForm.FdoProviderType.MySql:
                    {
                        return new PropertyPhysicalSettings4MySql();
                    }
                case SchemaEditorForm.FdoProviderType.SqlServer:
                    {
                        return new PropertyPhysicalSettings4SqlServer();
                    }
                default:
                    {
                        return new PropertyPhysicalSettings();
                    }
            }
        }
    }

    /// <summary>
    /// Oracle settings: the base fields plus a table type, which the copy constructor carries over.
    /// </summary>
    public class PropertyPhysicalSettings4Oracle : PropertyPhysicalSettings
    {
        private TableTypeType tableType;

        public TableTypeType TableType
        {
            get
            {
                return this.tableType;
            }
            set
            {
                this.tableType = value;
            }
        }

        public PropertyPhysicalSettings4Oracle()
            : base()
        {
        }
        public PropertyPhysicalSettings4Oracle(PropertyPhysicalSettings4Oracle value)
            : base(value)
        {
            this.tableType = value.tableType;
        }
    }

    /// <summary>
    /// MySql settings: the base fields plus column type, content type and table type, all carried
    /// over by the copy constructor.
    /// </summary>
    public class PropertyPhysicalSettings4MySql : PropertyPhysicalSettings
    {
        private ColumnTypeType columnType;
        private ContentTypeType contentType;
        private TableTypeType tableType;

        public TableTypeType TableType
        {
            get
            {
                return this.tableType;
            }
            set
            {
                this.tableType = value;
            }
        }

        public PropertyPhysicalSettings4MySql()
            : base()
        {
        }
        public PropertyPhysicalSettings4MySql(PropertyPhysicalSettings4MySql value)
            : base(value)
        {
            this.columnType = value.columnType;
            this.contentType = value.contentType;
            this.tableType = value.tableType;
        }

        public ColumnTypeType ColumnType
        {
            get
            {
                return this.columnType;
            }
            set
            {
                this.columnType = value;
            }
        }

        public ContentTypeType ContentType
        {
            get
            {
                return this.contentType;
            }
            set
            {
                this.contentType = value;
            }
        }
    }

    /// <summary>
    /// SqlServer settings: the base fields plus column, content and table type, a globally-unique
    /// flag, an identity seed and increment, and an identity flag.
    /// </summary>
    public class PropertyPhysicalSettings4SqlServer : PropertyPhysicalSettings
    {
        private ColumnTypeType columnType;
        private ContentTypeType contentType;
        private TableTypeType tableType;
        private bool globallyUnique = false;
        /// <summary>
        /// Seed and increment both default to 1, while globallyUnique and isIdentityProperty
        /// default to false.
        /// </summary>
        private int identitySeed = 1;
        private int identityIncrement = 1;
        private bool isIdentityProperty = false;

        public TableTypeType TableType
        {
            get
            {
                return this.tableType;
            }
            set
            {
                this.tableType = value;
            }
        }

        public PropertyPhysicalSettings4SqlServer()
            : base()
        {
        }
        public PropertyPhysicalSettings4SqlServer(PropertyPhysicalSettings4SqlServer value)
            : base(value)
        {
            this.columnType = value.columnType;
            this.contentType = value.contentType;
            this.globallyUnique = value.globallyUnique;
            this.identitySeed = value.identitySeed;
            this.identityIncrement = value.identityIncrement;
            this.tableType = value.tableType;
        }

        public ColumnTypeType ColumnType
        {
            get
            {
                return this.columnType;
            }
            set
            {
                this.columnType = value;
            }
        }

        public ContentTypeType ContentType
        {
            get
            {
                return this.contentType;
            }
            set
            {
                this.contentType = value;
            }
        }

        public bool GloballyUnique
        {
            get
            {
                return this.globallyUnique;
            }
            set
            {
                this.globallyUnique = value;
            }
        }

        public int IdentitySeed
        {
            get
            {
                return this.identitySeed;
            }
            set
            {
                this.identitySeed = value;
            }
        }

        public int IdentityIncrement
        {
            get
            {
                return this.identityIncrement;
            }
            set
            {
                this.identityIncrement = value;
            }
        }

        public bool IsIdentityProperty
        {
            get
            {
                return this.isIdentityProperty;
            }
            set
            {
                this.isIdentityProperty = value;
            }
        }
    }

    /// <summary>
    /// Typed list of settings over CollectionBase; the base class rejects null entries with
    /// ArgumentNullException.
    /// </summary>
    public class PropertyPhysicalSettingsCollection : System.Collections.CollectionBase
    {
        public PropertyPhysicalSettings this[int index]
        {
            get { return ((PropertyPhysicalSettings)List[index]); }
            set { List[index] = value; }
        }

        /// <summary>
        /// Returns the index at which the value was appended, e.g. 0 for the first Add.
        /// </summary>
        public int Add(PropertyPhysicalSettings value)
        {
            return (List.Add(value));
        }

        /// <summary>
        /// Matches by Equals, which is identity here, so a distinct copy that is equal under ==
        /// yields -1.
        /// </summary>
        public int IndexOf(PropertyPhysicalSettings value)
        {
            return (List.IndexOf(value));
        }

        public void Insert(int index, PropertyPhysicalSettings value)
        {
            List.Insert(index, value);
        }

        /// <summary>
        /// Finds the element by identity, like IndexOf. Removing an element that is not present
        /// throws ArgumentException from CollectionBase.
        /// </summary>
        public void Remove(PropertyPhysicalSettings value)
        {
            List.Remove(value);
        }

        public bool Contains(PropertyPhysicalSettings value)
        {
            return (List.Contains(value));
        }
    }
}
