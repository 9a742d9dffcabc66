/*
 * Represents one FDO class definition as an editor tree item. It keeps an editable copy of the
 * name, base class, abstract flag, identity properties, unique constraints and
 * locking/long-transaction flags next to a cached FDO FeatureClass or Class object. The
 * constructor that takes a ClassDefinition reads these values and builds a Property item for each
 * FDO property. Update(params object[]) applies dialog edits and marks the item modified. The
 * explicit conversion to ClassDefinition builds or refreshes the cached FDO object through
 * Update(FeatureClass), which writes the editor state back using the child Property items. Renames
 * and detaches are passed on to Schema's cascade helpers, and names are length-checked against
 * per-provider limits.
 */
using System;
using System.Collections.Generic;
using System.Text;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Providers.Rdbms.Override;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class FeatureClass : Item
    {
        /// <summary>
        /// ValidateName rejects a trimmed logical name longer than this many characters.
        /// </summary>
        public const int LOGICAL_MAX_NAME = 200;
        public const int PHYSICAL_MAX_NAME_Oracle = 30;
        public const int PHYSICAL_MAX_NAME_SqlServer = 128;
        public const int PHYSICAL_MAX_NAME_MySql = 64;
        public const int PHYSICAL_MAX_NAME_SqlServerSpatial = 128;
        /// <summary>
        /// Set by the constructors from SchemaEditorForm.ProviderType. For a provider type not
        /// listed there it keeps the int default 0, under which any non-empty trimmed physical name
        /// fails the length check.
        /// </summary>
        public int PHYSICAL_MAX_NAME;
        /// <summary>
        /// Selects which of _feature and _nonfeature is the live FDO object for this item.
        /// </summary>
        private ClassType _type = ClassType.ClassType_FeatureClass;
        /// <summary>
        /// Cached FDO object, used when _type is ClassType_FeatureClass. It is filled lazily by
        /// Update(FeatureClass), the explicit conversion or WeakReference.
        /// </summary>
        private OSGeo.FDO.Schema.FeatureClass _feature = null;
        private OvClassDefinition _ovClassDefinition = null;
        /// <summary>
        /// Cached FDO object, used for any other class type. It is filled the same lazy way as
        /// _feature.
        /// </summary>
        private OSGeo.FDO.Schema.Class _nonfeature = null;
        /// <summary>
        /// Holds "Schema.Class" when loaded from a base class that has a parent, otherwise a bare
        /// class name. Update(ClassDefinition, FeatureClass) qualifies a bare name with this
        /// class's own schema.
        /// </summary>
        string _baseClass = "";
        bool _isAbstract = false;
        private ClassPhysicalSettings _classPhysicalSettings;
        /// <summary>
        /// Identity property names. They are resolved to FDO data properties through LocateProperty
        /// only when the state is written back.
        /// </summary>
        private List<string> _identifierProperties = new List<string>();
        /// <summary>
        /// Each inner list holds the property names of one unique constraint.
        /// </summary>
        private List<List<string>> _uniqueConstraints = new List<List<string>>();
        private bool _isLock = true;
        private bool _isLongTrans = true;

        public override NameValidatingError ValidateName(string input)
        {
            // Errors from the base check are returned unchanged. The length limit applies only
            // when the base check passes.
            NameValidatingError type = base.ValidateName(input);
            if (type == NameValidatingError.ErrNone)
            {
                // For example, a name of 201 non-blank characters gives ErrTooLong.
                if (input.Trim().Length > LOGICAL_MAX_NAME)
                    return NameValidatingError.ErrTooLong;
            }
            return type;
        }

        public override NameValidatingError ValidatePhysicalElementName(string input)
        {
            NameValidatingError type = base.ValidatePhysicalElementName(input);
            if (type == NameValidatingError.ErrNone)
            {
                // For example, under Oracle the limit is 30, so a 31-character trimmed name gives
                // ErrTooLong.
                if (input.Trim().Length > PHYSICAL_MAX_NAME)
                    return NameValidatingError.ErrTooLong;
            }
            return type;
        }

        public ClassPhysicalSettings ClassPhysicalSettings
        {
            get { return _classPhysicalSettings; }
            set { _classPhysicalSettings = value; }
        }

        public OvClassDefinition OvClassDefinition
        {
            get { return _ovClassDefinition; }
        }

        public string BaseClass
        {
            get { return _baseClass; }
            set { _baseClass = value; }
        }

        public List<string> IdentifierProperties
        {
            get { return _identifierProperties; }
        }

        public List<List<string>> UniqueConstraints
        {
            get { return _uniqueConstraints; }
        }

        public override ItemTreeNode CreateTreeNode()
        {
            return new FeatureClassNode(this);
        }

        /// <summary>
        /// Expected args order: name, description, ClassType, base class, abstract flag, identifier
        /// list, unique-constraint list, lock flag, long-transaction flag. The
        /// ClassPhysicalSettings is taken from the last element. A wrong type at any position
        /// throws InvalidCastException.
        /// </summary>
        public void Update(params object[] args)
        {
            string oldName = Name;
            Name = (String)args[0];
            Description = (String)(args[1]);
            _type = (ClassType)(args[2]);
            BaseClass = (String)(args[3]);
            IsAbstract = (bool)(args[4]);
            // The caller's lists are copied element by element, so this item does not hold a
            // reference to them.
            IdentifierProperties.Clear();
            List<string> newIdentifier = (List<string>)(args[5]);
            foreach (string identifierProperty in newIdentifier)
            {
                IdentifierProperties.Add(identifierProperty);
            }
            // Every child must be a Property. For each data property, InternalIdentifier is set to
            // match membership in the new identifier list. Identifier properties also have their
            // nullable attribute refreshed.
            foreach(Item child in Children)
            {
                Property propertyItem = (Property)child;
                DataPropertyAttributesCollection dataPropertyAttributes = propertyItem.Properties as DataPropertyAttributesCollection;
                if (dataPropertyAttributes != null)
                {
                    if (IdentifierProperties.Contains(propertyItem.Name))
                    {
                        dataPropertyAttributes.InternalIdentifier = true;
                        propertyItem.UpdateNullableAttribute();
                    }
                    else
                        dataPropertyAttributes.InternalIdentifier = false;
                }
            }
            UniqueConstraints.Clear();
            List<List<string>> newConstraints = (List<List<string>>)(args[6]);
            foreach (List<string> newConstraint in newConstraints)
            {
                List<string> newProperties = new List<string>();
                foreach (string newProperty in newConstraint)
                {
                    newProperties.Add(newProperty);
                }
                _uniqueConstraints.Add(newProperties);
            }
            IsLock = (bool)(args[7]);
            IsLongTrans = (bool)(args[8]);
            // Marks edits as pending; Update(FeatureClass) clears this flag after writing to FDO.
            IsModified = true;
            _classPhysicalSettings = ClassPhysicalSettings.CopyFrom((ClassPhysicalSettings)(args[args.Length - 1]));
            // The physical-mapping modified flag follows whatever the new settings report.
            IsPhysicalMappingModified = _classPhysicalSettings.IsPhysicalMappingChanged;
        }

        /// <summary>
        /// Points the FDO feature's GeometryProperty at a geometric property among the children. If
        /// there are several, the last one in child order wins. If there are none, it is set to
        /// null.
        /// </summary>
        public static void UpdateGeometric(OSGeo.FDO.Schema.FeatureClass feature, FeatureClass cls)
        {
            bool find = false;
            foreach (Item s in cls.Children)
            {
                Property p = (Property)s;
                PropertyDefinition pro = (PropertyDefinition)p;
                GeometricPropertyDefinition gpro = pro as GeometricPropertyDefinition;
                if (gpro != null)
                {
                    feature.GeometryProperty = gpro;
                    find = true;
                }
            }
            if (!find)
                feature.GeometryProperty = null;
        }

        /// <summary>
        /// Writes the editor state into clsdef. Properties are synced from the children, and
        /// identity properties and unique constraints are rebuilt from their names. The caller must
        /// make sure clsdef.Capabilities is not null, as Update(FeatureClass) does.
        /// </summary>
        public static void Update(ClassDefinition clsdef, FeatureClass cls)
        {
            clsdef.Name = cls.Name;
            clsdef.Description = cls.Description;
            string schema;
            string strcls;
            string baseName = cls._baseClass;
            // Example: base "Parcel" in schema "Land" becomes "Land.Parcel", which Split turns
            // into schema "Land" and class "Parcel". If the class part comes out empty,
            // LocateClass returns null and the base class becomes null.
            if(baseName.IndexOf(".")==-1)
                baseName=cls.Parent.Name+"."+baseName;
            Schema.Split(baseName, '.', out schema, out strcls);
            // WeakReference returns the base class's cached FDO object, creating an empty one if
            // needed. The base class's own state is not rewritten here.
            clsdef.BaseClass = WeakReference(LocateClass(cls.Parent.Parent, schema, strcls));
            clsdef.IsAbstract = cls._isAbstract;

            // First adds every child property that clsdef does not yet contain.
            foreach (Item s in cls.Children)
            {
                Property p = (Property)s;
                PropertyDefinition pro = (PropertyDefinition)p;
                if (!clsdef.Properties.Contains(pro))
                    clsdef.Properties.Add(pro);
            }

            // Then calls Delete on each property of clsdef that matches no child item.
            for (int i = 0; i < clsdef.Properties.Count; i++)
            {
                PropertyDefinition temp = null;
                foreach (Item s in cls.Children)
                {
                    Property p = (Property)s;
                    PropertyDefinition pro = (PropertyDefinition)p;
                    if (pro.Equals(clsdef.Properties[i]))
                    {
                        temp = pro;
                        break;
                    }
                }
                if (temp == null)
                {
                    clsdef.Properties[i].Delete();
                }
            }

            // Each identity name is looked up through the item path. A name that resolves to a
            // non-data property fails the DataPropertyDefinition cast.
            clsdef.IdentityProperties.Clear();
            foreach (string id in cls._identifierProperties)
            {
                DataPropertyDefinition pro = (DataPropertyDefinition)(PropertyDefinition)(LocateProperty(cls, id));
                clsdef.IdentityProperties.Add(pro);
            }

            // Unique constraints are rebuilt fresh from the stored name lists, one FDO
            // UniqueConstraint per inner list.
            clsdef.UniqueConstraints.Clear();
            foreach (List<string> strs in cls._uniqueConstraints)
            {
                UniqueConstraint uniConstraint = new UniqueConstraint();
                foreach (string str in strs)
                {
                    uniConstraint.Properties.Add((DataPropertyDefinition)(PropertyDefinition)(LocateProperty(cls, str)));
                }
                clsdef.UniqueConstraints.Add(uniConstraint);
            }

            clsdef.Capabilities.SupportsLocking = cls._isLock;
            clsdef.Capabilities.SupportsLongTransactions = cls._isLongTrans;

        }

        /// <summary>
        /// Creates the FDO object for the current _type if it is missing, with name and description
        /// only, and gives it capabilities before Update fills in the rest. Feature classes also
        /// get their geometry property set. IsModified is cleared at the end.
        /// </summary>
        public static void Update( FeatureClass cls )
        {
            if ( cls._type == ClassType.ClassType_FeatureClass )
            {
                if ( cls._feature == null )
                    cls._feature = new OSGeo.FDO.Schema.FeatureClass( cls.Name, cls.Description );
                if ( cls._feature.Capabilities == null )
                    cls._feature.Capabilities = new ClassCapabilities( cls._feature );
                Update( cls._feature, cls );
                UpdateGeometric( cls._feature, cls );
            }
            else
            {
                if ( cls._nonfeature == null )
                    cls._nonfeature = new OSGeo.FDO.Schema.Class( cls.Name, cls.Description );
                if ( cls._nonfeature.Capabilities == null )
                    cls._nonfeature.Capabilities = new ClassCapabilities( cls._nonfeature );
                Update( cls._nonfeature, cls );
            }
            cls.IsModified = false;
        }

        /// <summary>
        /// Returns the cached FDO object as it stands, without the refresh the explicit conversion
        /// performs. It can be null if the object was never built.
        /// </summary>
        public OSGeo.FDO.Schema.ClassDefinition UnchangedFdoClass
        {
            get
            {
                if (_type == ClassType.ClassType_FeatureClass)
                    return _feature;
                else
                    return _nonfeature;
            }
        }

        /// <summary>
        /// Rebuilds the cached FDO object through Update(cls) when it is missing or
        /// IsCascadModified is set; otherwise returns it as is. A null item converts to null.
        /// </summary>
        public static explicit operator OSGeo.FDO.Schema.ClassDefinition(FeatureClass cls)
        {
            if (cls == null)
                return null;
            if (cls._type == ClassType.ClassType_FeatureClass)
            {
                if (cls._feature == null || cls.IsCascadModified)
                {
                    Update(cls);
                }
                return cls._feature;
            }
            else
            {
                if (cls._nonfeature == null || cls.IsCascadModified)
                {
                    Update(cls);
                }
                return cls._nonfeature;
            }
        }

        /// <summary>
        /// The chained constructor first sets provider defaults. Here the provider limit is set
        /// again, and the remaining defaults are replaced with values read from cls.
        /// </summary>
        public FeatureClass(Item parent, OSGeo.FDO.Schema.ClassDefinition cls, OvClassDefinition ovClassDef, bool isCreated )
            :
            this(parent, cls.Name, cls.Description, isCreated)
        {
            if (SchemaEditorForm.ProviderType == SchemaEditorForm.FdoProviderType.Oracle)
            {
                PHYSICAL_MAX_NAME = PHYSICAL_MAX_NAME_Oracle;
            }
            else if (SchemaEditorForm.ProviderType == SchemaEditorForm.FdoProviderType.SqlServer)
            {
                PHYSICAL_MAX_NAME = PHYSICAL_MAX_NAME_SqlServer;
            }
            else if (SchemaEditorForm.ProviderType == SchemaEditorForm.FdoProviderType.MySql)
            {
                PHYSICAL_MAX_NAME = PHYSICAL_MAX_NAME_MySql;
            }
            else if (SchemaEditorForm.ProviderType == SchemaEditorForm.FdoProviderType.SQLServerSpatial)
            {
                PHYSICAL_MAX_NAME = PHYSICAL_MAX_NAME_SqlServerSpatial;
            }
            
            _ovClassDefinition = ovClassDef;
            // Physical settings come from the override definition, with the default settings used
            // when none are returned.
            _classPhysicalSettings = PhysicalMappingUI.GetClassPhysicalMappingSetting(ovClassDef);
            if (_classPhysicalSettings == null)
                _classPhysicalSettings = ClassPhysicalSettings.GetDefaultClassPhysicalSettings();

            // The loaded object is cached in the field that matches its concrete FDO type.
            if (cls is OSGeo.FDO.Schema.Class)
                this._nonfeature = (OSGeo.FDO.Schema.Class)(OSGeo.FDO.Schema.ClassDefinition)cls;
            if (cls is OSGeo.FDO.Schema.FeatureClass)
                this._feature = (OSGeo.FDO.Schema.FeatureClass)(OSGeo.FDO.Schema.ClassDefinition)cls;
            this._type = cls.ClassType;
            // Example: a base class "Parcel" whose parent schema is "Land" is stored as
            // "Land.Parcel"; without a parent it is stored as "Parcel".
            if (cls.BaseClass != null)
            {
                if (cls.BaseClass.Parent != null)
                {
                    _baseClass = cls.BaseClass.Parent.Name + "." + cls.BaseClass.Name;
                }
                else
                {
                    _baseClass = cls.BaseClass.Name;
                }
            }
            _isAbstract = cls.IsAbstract;
            foreach (DataPropertyDefinition id in cls.IdentityProperties)
            {
                IdentifierProperties.Add(id.Name);
            }
            foreach (UniqueConstraint constraint in cls.UniqueConstraints)
            {
                List<string> properties = new List<string>();
                foreach (DataPropertyDefinition property in constraint.Properties)
                {
                    properties.Add(property.Name);
                }
                _uniqueConstraints.Add(properties);
            }

            // Each FDO property becomes a Property item with this class as its parent, paired with
            // the physical override found by its name.
            foreach (PropertyDefinition prop in cls.Properties)
            {
                IOvPropertyDefinition phyPro = PhysicalMappingUtil.GetOvPropertyDefinition(ovClassDef, prop.Name);
                Property pro = new Property(this, prop, phyPro, isCreated);
            }

            // The lock and long-transaction flags keep the provider defaults unless cls carries
            // capabilities.
            if (cls.Capabilities != null)
            {
                _isLongTrans = cls.Capabilities.SupportsLongTransactions;
                _isLock = cls.Capabilities.SupportsLocking;
            }
        }

        /// <summary>
        /// Besides the provider name limit, new classes get default physical settings, and the lock
        /// and long-transaction flags follow the current provider's capabilities.
        /// </summary>
        public FeatureClass(Item parent, string name, string desc, bool created)
            : base(parent, name, desc, created)
        {
            if (SchemaEditorForm.ProviderType == SchemaEditorForm.FdoProviderType.Oracle)
            {
                PHYSICAL_MAX_NAME = PHYSICAL_MAX_NAME_Oracle;
            }
            else if (SchemaEditorForm.ProviderType == SchemaEditorForm.FdoProviderType.SqlServer)
            {
                PHYSICAL_MAX_NAME = PHYSICAL_MAX_NAME_SqlServer;
            }
            else if (SchemaEditorForm.ProviderType == SchemaEditorForm.FdoProviderType.MySql)
            {
                PHYSICAL_MAX_NAME = PHYSICAL_MAX_NAME_MySql;
            }
            else if (SchemaEditorForm.ProviderType == SchemaEditorForm.FdoProviderType.SQLServerSpatial)
            {
                PHYSICAL_MAX_NAME = PHYSICAL_MAX_NAME_SqlServerSpatial;
            }

            _classPhysicalSettings = ClassPhysicalSettings.GetDefaultClassPhysicalSettings();

            _isLock = SchemaEditorForm.ProviderCapabilities.SupportLocking;
            _isLongTrans = SchemaEditorForm.ProviderCapabilities.SupportLongTransaction;
        }

        /// <summary>
        /// Looks up an item by the path "&lt;parent path&gt;.&lt;class name&gt;".
        /// </summary>
        FeatureClass LocateBaseClass(Item parent, OSGeo.FDO.Schema.ClassDefinition cls)
        {
            StringBuilder strBuilder = new StringBuilder();
            strBuilder.Append( parent.GetPath( '.' ) );
            strBuilder.Append( '.' + cls.Name );
            return (FeatureClass)Item.LocateItem( strBuilder.ToString() );
        }

        public override String Name
        {
            get
            {
                return base.Name;
            }
            // The cascade runs only for a real rename of a class that sits under a schema inside a
            // store. Setting the same name again does nothing further.
            set
            {
                String oldName = base.Name;
                base.Name = value;
                if (Parent != null)
                {
                    if (Parent.Parent != null)
                    {
                        if (oldName != value)
                        {
                            Schema.UpdateClassCascade(Parent.Parent, Parent.Name, oldName, value);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Parent and name are captured first because they are used again after base.Detach.
        /// </summary>
        public override void Detach()
        {
            Item parent = Parent;
            string nameTobeDeleted = Name;

            // A class loaded from the source (not created in this session) under a Schema is first
            // removed from the schema through InternalClear, unless its InternalName is "fake".
            if (!IsCreated && parent != null && InternalName != "fake")
            {
                if (parent is Schema)
                {
                    Schema schema = (Schema)parent;
                    schema.InternalClear(nameTobeDeleted);
                }
            }
            base.Detach();
            if (parent != null)
            {
                if (parent.Parent != null)
                {
                    // Afterwards, references to the class elsewhere in the store are handled by
                    // Schema.DeleteClassCascade.
                    Schema.DeleteClassCascade(parent.Parent, parent.Name, nameTobeDeleted);
                }
            }

        }

        /// <summary>
        /// Removes a property's FDO definition from the live FDO class. A data property is dropped
        /// from every unique constraint and from the identity properties. A geometric property that
        /// is the current geometry property clears it. Finally the property leaves Properties.
        /// Nothing happens if the FDO object has not been built.
        /// </summary>
        public void InternalClear(Property property)
        {
            ClassDefinition pClass = null;
            if (_type == ClassType.ClassType_FeatureClass)
                pClass = _feature;
            else
                pClass = _nonfeature;
            if (pClass != null)
            {
                PropertyDefinition prop = (PropertyDefinition)property;
                if (prop is DataPropertyDefinition)
                {
                    DataPropertyDefinition dprop = (DataPropertyDefinition)prop;
                    foreach (UniqueConstraint constraint in pClass.UniqueConstraints)
                    {
                        if (constraint.Properties.Contains(dprop))
                        {
                            constraint.Properties.Remove(dprop);
                        }
                    }
                    RemoveProperty(pClass.IdentityProperties, dprop, property.IsCreated);
                }
                if (prop is GeometricPropertyDefinition && pClass is OSGeo.FDO.Schema.FeatureClass)
                {
                    OSGeo.FDO.Schema.FeatureClass feature = (OSGeo.FDO.Schema.FeatureClass)pClass;
                    GeometricPropertyDefinition gprop = (GeometricPropertyDefinition)prop;
                    if (feature.GeometryProperty != null && feature.GeometryProperty.Equals(gprop))
                    {
                        feature.GeometryProperty = null;
                    }
                }
                RemoveProperty(pClass.Properties, prop, property.IsCreated);
            }
        }

        /// <summary>
        /// Does nothing when the name is absent. For a loaded property, the entry found by name is
        /// removed, which may be a different instance from pro. For a created property, pro itself
        /// is removed.
        /// </summary>
        private void RemoveProperty(PropertyDefinitionCollection col, PropertyDefinition pro, Boolean isCreated)
        {
            if (col.Contains(pro.Name))
            {
                if (!isCreated)
                {
                    PropertyDefinition pro1 = col[pro.Name];
                    col.Remove(pro1);
                }
                else
                {
                    col.Remove(pro);
                }
            }
        }
        /// <summary>
        /// Same rule as the PropertyDefinitionCollection overload, applied to the identity property
        /// collection.
        /// </summary>
        private void RemoveProperty(DataPropertyDefinitionCollection col, DataPropertyDefinition pro, Boolean isCreated)
        {
            if (col.Contains(pro.Name))
            {
                if (!isCreated)
                {
                    DataPropertyDefinition pro1 = col[pro.Name];
                    col.Remove(pro1);
                }
                else
                {
                    col.Remove(pro);
                }
            }
        }
        public override Boolean Accept(IVisitor visitor, OperatorMode mode, params object[] args)
        {
            return visitor.VisitFeatureClass(this, mode, args);
        }

        public override String[] EnumerateCommands()
        {
            return (new String[]{"Property.New", "Class.Delete", "Class.Edit" });
        }

        public override String ChildTypeName
        {
            get
            {
                return LocalizedStrings.GetString("Default.PropertyName");
            }
        }

        /// <summary>
        /// Example: a class at path "Store.Land.Parcel" and name "Area" give the lookup path
        /// "Store.Land.Parcel.Area".
        /// </summary>
        public static Property LocateProperty(FeatureClass feature, String name)
        {
            StringBuilder strBuilder = new StringBuilder();
            strBuilder.Append(feature.GetPath('.'));
            strBuilder.Append('.' + name);
            return (Property)Item.LocateItem(strBuilder.ToString());
        }

        /// <summary>
        /// An empty or null class name returns null without a lookup; otherwise the path is
        /// "&lt;store path&gt;.&lt;schema&gt;.&lt;class&gt;".
        /// </summary>
        public static FeatureClass LocateClass(Item store, String parentSchema, String cls)
        {
            if (String.IsNullOrEmpty(cls))
                return null;

            StringBuilder strBuilder = new StringBuilder();
            strBuilder.Append( store.GetPath( '.' ) );
            strBuilder.Append('.' + parentSchema);
            strBuilder.Append('.' + cls);
            return (FeatureClass)Item.LocateItem( strBuilder.ToString() );
        }

        /// <summary>
        /// The copy has no parent and is marked as not created. A deep clone also clones and
        /// attaches the child properties and copies the identifier and constraint lists. A shallow
        /// clone has no children and shares both lists with this item.
        /// </summary>
        public FeatureClass Clone( Boolean isDeepClone )
        {
            FeatureClass cls = new FeatureClass((Item)null, Name, Description, false);
            cls.Type = this.Type;
            cls.BaseClass = this.BaseClass;
            cls.IsAbstract = this.IsAbstract;
            cls.IsLock = this.IsLock;
            cls.IsLongTrans = this.IsLongTrans;

            if (isDeepClone)
            {
                cls._classPhysicalSettings = ClassPhysicalSettings.CopyFrom(this._classPhysicalSettings);
                foreach (Item s in Children)
                {
                    Property p = (Property)s;
                    Property clone = p.Clone();
                    clone.Attach(cls);
                }
                foreach (string identifier in IdentifierProperties)
                {
                    cls._identifierProperties.Add(identifier);
                }
                foreach (List<string> strs in _uniqueConstraints)
                {
                    List<string> newConstraint = new List<string>();
                    foreach (string str in strs)
                    {
                        newConstraint.Add(str);
                    }
                    cls._uniqueConstraints.Add(newConstraint);
                }
            }
            else
            {
                // These lists are shared by reference, so a change through either item shows in
                // both.
                cls._identifierProperties = this._identifierProperties;
                cls._uniqueConstraints = this._uniqueConstraints;
                cls._classPhysicalSettings = ClassPhysicalSettings.CopyFrom(this._classPhysicalSettings);
            }
            return (cls);
        }

        /// <summary>
        /// Copies the editable settings back from a clone and takes over its lists by reference.
        /// Children, physical settings and the cached FDO object are left as they are.
        /// </summary>
        public void CopyFrom( FeatureClass clone )
        {
            Name = clone.Name;
            Description = clone.Description;
            Type = clone.Type;
            BaseClass = clone.BaseClass;
            IsAbstract = clone.IsAbstract;
            IsLock = clone.IsLock;
            IsLongTrans = clone.IsLongTrans;
            _identifierProperties = clone._identifierProperties;
            _uniqueConstraints = clone._uniqueConstraints;
        }

        public ClassType Type
        {
            get { return _type; }
            set { _type = value; }
        }

        public bool IsAbstract
        {
            get { return _isAbstract; }
            set { _isAbstract = value; }
        }

        public bool IsLock
        {
            get { return _isLock; }
            set { _isLock = value; }
        }

        public bool IsLongTrans
        {
            get { return _isLongTrans; }
            set { _isLongTrans = value; }
        }

        /// <summary>
        /// Returns the cached FDO object, creating an empty one with only name and description if
        /// needed. Unlike the explicit conversion, it writes no editor state into it. A null item
        /// gives null.
        /// </summary>
        public static ClassDefinition WeakReference(FeatureClass cls)
        {
            if (cls == null)
                return null;
            if (cls._type == ClassType.ClassType_FeatureClass)
            {
                if (cls._feature == null)
                {
                    cls._feature = new OSGeo.FDO.Schema.FeatureClass(cls.Name, cls.Description);
                }
                return cls._feature;
            }
            else
            {
                if (cls._nonfeature == null)
                {
                    cls._nonfeature = new OSGeo.FDO.Schema.Class(cls.Name, cls.Description);
                }
                return cls._nonfeature;
            }
        }
    }
}
