/*
 * Wraps one FDO property definition (data, geometric, object or association) as an editable
 * schema-tree item. The definition-based constructor copies the definition into private fields and
 * into a type-specific attributes collection, so both start equal. Update(params) pulls edited
 * values back from such a collection into the fields. The static Update(Property) writes the
 * fields into a cached FDO definition of the matching kind, and the explicit conversion to
 * PropertyDefinition calls it whenever that cache is missing or IsModified is set. Renames and
 * Detach cascade through Schema, and Clone and CopyFrom copy the editable state between instances.
 */
using System;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Providers;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Providers.Rdbms.Override;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
	public class Property : Item
	{
		/// <summary>
		/// Logical name limits used by ValidateName; the 11-character limit applies only when the
		/// provider is Shp.
		/// </summary>
		public const int LOGICAL_MAX_NAME = 200;
        public const int LOGICAL_MAX_NAME_SHP = 11;
		public const int PHYSICAL_MAX_NAME_Oracle = 30;
        public const int PHYSICAL_MAX_NAME_SqlServer = 128;
		public const int PHYSICAL_MAX_NAME_MySql = 64;

        /// <summary>
        /// Physical name limit set by both constructors from SchemaEditorForm.ProviderType (Oracle
        /// 30, SqlServer 128, MySql 64); for any other provider it keeps the int default of 0.
        /// </summary>
        public int PHYSICAL_MAX_NAME;

        /// <summary>
        /// Length limits are checked only after the base check returns ErrNone, and they count the
        /// trimmed input. Example with Shp: "STREET_NAME1" trims to 12 characters, which is more
        /// than 11, so the result is ErrTooLong. With another provider, only names over 200
        /// characters fail.
        /// </summary>
        public override NameValidatingError ValidateName(string input)
        {
            NameValidatingError err = base.ValidateName(input);
            if (err == NameValidatingError.ErrNone)
            {
                if (SchemaEditorForm.ProviderType == SchemaEditorForm.FdoProviderType.Shp && input.Trim().Length > LOGICAL_MAX_NAME_SHP)
                {
                    return NameValidatingError.ErrTooLong;
                }
                if (input.Trim().Length > LOGICAL_MAX_NAME)
                    return NameValidatingError.ErrTooLong;
            }

            return err;
        }

        /// <summary>
        /// Same pattern as ValidateName but against PHYSICAL_MAX_NAME. Example with Oracle: a
        /// 31-character trimmed column name returns ErrTooLong, and 30 characters pass.
        /// </summary>
        public override NameValidatingError ValidatePhysicalElementName(string input)
        {
            NameValidatingError err = base.ValidatePhysicalElementName(input);
            if (err == NameValidatingError.ErrNone && input.Trim().Length > PHYSICAL_MAX_NAME)
                return NameValidatingError.ErrTooLong;

            return err;
        }

		#region class members
		/// <summary>
		/// Cached FDO definitions, one per kind. Only the one matching _propertyType is filled and
		/// returned by Update(Property) and the explicit conversion; the constructor keeps the
		/// incoming definition here so it is updated in place.
		/// </summary>
		private DataPropertyDefinition       _dataPro;
		private GeometricPropertyDefinition  _geometricPro;
		private ObjectPropertyDefinition     _objPro;
		private AssociationPropertyDefinition _associatePro;
        /// <summary>
        /// Attributes collection bound to the editor. It is created by
        /// PropertyAttributesCollectionFactory from the property type and later replaced by
        /// Update(params), Clone or CopyFrom.
        /// </summary>
        private PropertyAttributesCollection properties;
        private PropertyType _propertyType;
        private bool _systemGenerated;

         /// <summary>
         /// The setter changes only the type field; it does not recreate the attributes collection,
         /// so the caller must supply a matching collection through Update(params).
         /// </summary>
         public PropertyType PropertyType
        {
            get { return _propertyType; }
            set { _propertyType = value; }
        }

        /// <summary>
        /// Gets or sets the class name on which this association property depends.
        /// This is a only legal operation on association property. Return null if 
        /// this property is not an association property.
        /// </summary>
        public String ObjectClass
        {
            // Backed by typeOfObject, which the definition-based constructor fills for object
            // properties in "Schema.Class" form; its default is the empty string.
            get { return typeOfObject;  }
            set {  typeOfObject = value; }
        }
        /// <summary>
        /// Gets or sets the associated class name on which this association property depends.
        /// This is a only legal operation on association property. Return null if 
        /// this property is not an association property.
        /// </summary>
        public String AssociatedClass
        {
            // Holds only the associated class name, without a schema. Update(Property) looks it up
            // in the schema named by this property's grandparent.
            get { return associatedClass; }
            set { associatedClass = value; }
        }

        /// <summary>
        /// Names of the associated class's identity properties. The getter returns the live list,
        /// and Update(Property) resolves each name on the associated class.
        /// </summary>
        private System.Collections.Generic.List<System.String> _identityProperty = new System.Collections.Generic.List<System.String>();
        public System.Collections.Generic.List<System.String> IdentityProperties
        {
            get { return _identityProperty; }
        }

        /// <summary>
        /// Reverse identity names, resolved by Update(Property) on this property's own parent class
        /// instead of the associated class.
        /// </summary>
        private System.Collections.Generic.List<System.String> _reverseIdentityProperty = new System.Collections.Generic.List<System.String>();
        public System.Collections.Generic.List<System.String> ReverseIdentityProperties
        {
            get { return _reverseIdentityProperty; }
        }
        private PropertyPhysicalSettings _propertyPhysicalSettings;
        /// <summary>
        /// Set only by the definition-based constructor; it stays null for properties built with
        /// the create constructor, including clones.
        /// </summary>
        private IOvPropertyDefinition _iovPropertyDefintion;
        public PropertyPhysicalSettings PropertyPhysicalSettings
        {
            get { return _propertyPhysicalSettings; }
            set { _propertyPhysicalSettings = value; }
        }
        public IOvPropertyDefinition IOvPropertyDefinition
        {
            get { return _iovPropertyDefintion; }
        }
        #endregion

        /// <summary>
		/// clone it
		/// </summary>
		/// <returns>a clone</returns>
		public Property Clone()
		{
            // The clone gets a null parent and isCreated false, so it starts detached. It shares
            // the same PropertyPhysicalSettings object, because that reference is passed straight
            // into the constructor. The cached FDO definitions and the override definition are not
            // copied, so converting the clone builds fresh definitions.
            Property clone = new Property(null, Name, Description, _propertyPhysicalSettings, false);
            clone.PHYSICAL_MAX_NAME = PHYSICAL_MAX_NAME;
            clone._propertyType = this._propertyType;
            clone._systemGenerated = this._systemGenerated;
            clone._readOnly = this._readOnly;
            clone._dataType = this._dataType;
            clone._defaultValue = this._defaultValue;
            clone._autoGenerated = this._autoGenerated;
            clone._nullable = this._nullable;
            clone._length = this._length;
            clone._precision = this._precision;
            clone._scale = this._scale;
            clone._constraintType = this._constraintType;
            clone._minValue = this._minValue;
            clone._maxValue = this._maxValue;
            clone._minInclusive = this._minInclusive;
            clone._maxInclusive = this._maxInclusive;

            // The clone already has its own empty ConstraintList from the field initializer, so
            // values are copied into it rather than sharing the original list.
            clone._valueList.dataType = this._valueList.dataType;
            clone._valueList.length = this._valueList.length;

            foreach (string val in this._valueList.ConstraintValueList)
                clone._valueList.ConstraintValueList.Add(val);
            clone.geometryType = this.geometryType;
            clone.hasElevation = this.hasElevation;
            clone.hasMeasure = this.hasMeasure;
            clone.spatialContext = this.spatialContext;

            clone.typeOfObject = this.typeOfObject;
            clone.objectType = this.objectType;
            clone.orderType = this.orderType;
            // This is the object property's single identity name, distinct from the association's
            // _identityProperty list below.
            clone.identityProperty = this.identityProperty;

            clone.associatedClass = this.associatedClass;
            clone.deleteRule = this.deleteRule;
            // Lists are copied element by element so that editing the clone's lists leaves the
            // original untouched.
            foreach (string val in this._identityProperty)
                clone._identityProperty.Add(val);
            clone.lockCascade = this.lockCascade;
            clone.multiplicity = this.multiplicity;
            clone.reverseName = this.reverseName;
            clone.reverseMultiplicity = this.reverseMultiplicity;
            foreach (string val in this._reverseIdentityProperty)
                clone._reverseIdentityProperty.Add(val);

            // The cloned collection's Owner is pointed at the clone for object and association
            // collections; otherwise it would still refer to the original property.
            clone.properties = (PropertyAttributesCollection)this.properties.Clone();
            if (clone.properties is ObjectPropertyAttributesCollection)
            {
                (clone.properties as ObjectPropertyAttributesCollection).Owner = clone;
            }
            if (clone.properties is AssociationPropertyAttributesCollection)
            {
                (clone.properties as AssociationPropertyAttributesCollection).Owner = clone;
            }
			return clone;
		}

        /// <summary>
        /// Gets the tree node representing this item
        /// </summary>
        /// <returns></returns>
        public override ItemTreeNode CreateTreeNode()
        {
            return new PropertyNode(this);
        }

		#region  data members related to all properties
        /// <summary>
        /// Defaults for a newly created property: a nullable String of length 50 with precision 1
        /// and no constraint.
        /// </summary>
        private DataType _dataType = DataType.DataType_String;
        private string _defaultValue="";
        private bool _nullable=true;
        private bool _readOnly;
        private bool _autoGenerated;

        private int _length = 50;
        private int _precision = 1;
        private int _scale;
        /// <summary>
        /// Constraint kind as read by Update(Property): 1 builds a range constraint, 2 builds a
        /// list constraint, and any other value leaves the definition's constraint alone. The
        /// definition-based constructor stores 0 when there is none.
        /// </summary>
        private int _constraintType;
        private string _minValue = "";
        private string _maxValue = "";
        private bool _minInclusive;
        private bool _maxInclusive;
        /// <summary>
        /// String forms of the list constraint values, converted back to DataValues with _dataType
        /// in Update(Property).
        /// </summary>
        private ConstraintList _valueList = new ConstraintList();

        /// <summary>
        /// Passed unchanged to and from GeometricPropertyDefinition.GeometryTypes.
        /// </summary>
        private int geometryType;
        private bool hasElevation;
        private bool hasMeasure;
        private String spatialContext = "";

		#endregion
		#region   object property data members
        /// <summary>
        /// "Schema.Class" text. Update(Property) splits it at the first dot to locate the class.
        /// </summary>
        private String typeOfObject = "";
        private ObjectType objectType;
        private OrderType orderType;
        private String identityProperty = "";
		#endregion
		#region   association property data members
        private String associatedClass = "";
        private DeleteRule deleteRule = DeleteRule.DeleteRule_Break;
        private bool lockCascade;
        /// <summary>
        /// The multiplicity defaults come from LocalizedStrings, so a new property's initial text
        /// depends on the loaded string resources.
        /// </summary>
        private string multiplicity = LocalizedStrings.GetString("AssocProperty.Multi_M");
        private String reverseName = "";
        private string reverseMultiplicity = LocalizedStrings.GetString("AssocProperty.ReverseMulti_Zero");
		#endregion

		/// <summary>
		/// The parent must be a FeatureClass, because it is cast to one below. The incoming
		/// definition becomes the cached definition of its kind, so later writes from
		/// Update(Property) modify that same object.
		/// </summary>
		public Property(Item parent , PropertyDefinition proDef, IOvPropertyDefinition iovPropDef, bool isCreated) : base(parent, proDef.Name, proDef.Description, isCreated)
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

            _propertyType = proDef.PropertyType;
            _systemGenerated = proDef.IsSystem;
            _iovPropertyDefintion = iovPropDef;

            // Physical settings come from the override definition when PhysicalMappingUI returns
            // them, and from the defaults otherwise.
            _propertyPhysicalSettings = PhysicalMappingUI.GetPropertyPhysicalMappingSetting(iovPropDef);
            if (_propertyPhysicalSettings == null)
            {
                _propertyPhysicalSettings = Autodesk.GeoSpatialManager.GMSchemaEditor.PropertyPhysicalSettings.GetDefaultPropertyPhysicalSettings();
            }

            // find if it's an identifier property
            FeatureClass fc = (FeatureClass)parent;
            // For SQL Server identifier properties, the class-level GloballyUnique, seed and
            // increment are copied onto the property's settings. The casts assume both settings
            // objects are the SQL Server variants.
            if (SchemaEditorForm.ProviderType == SchemaEditorForm.FdoProviderType.SqlServer)
            {
                if (fc.ClassPhysicalSettings != null && fc.IdentifierProperties.Contains(proDef.Name))
                {
                    PropertyPhysicalSettings4SqlServer propPhysSettings = (PropertyPhysicalSettings4SqlServer)_propertyPhysicalSettings;
                    ClassPhysicalSettings4SqlServer classPhysSettings = (ClassPhysicalSettings4SqlServer)fc.ClassPhysicalSettings;
                    propPhysSettings.GloballyUnique = classPhysSettings.GloballyUnique;
                    propPhysSettings.IdentityIncrement = classPhysSettings.IdentityIncrement;
                    propPhysSettings.IdentitySeed = classPhysSettings.IdentitySeed;
                }
            }

            // The collection type follows _propertyType, while the branch below follows the
            // runtime type of proDef. Each branch uses chained assignments so that the private
            // field and the collection entry receive the same value.
            properties = PropertyAttributesCollectionFactory.CreateAttributesCollection(_propertyType, this);
            if (proDef is DataPropertyDefinition)
            {
                DataPropertyAttributesCollection doc = properties as DataPropertyAttributesCollection;
                DataPropertyDefinition dpd = (DataPropertyDefinition)proDef;
                _dataPro = dpd;

                doc.Precision = _precision = dpd.Precision;
                doc.Scale = _scale = dpd.Scale;
                doc.DataType = _dataType = dpd.DataType;
                doc.Length = _length = dpd.Length;
                // DateTime defaults are normalised by FdoDataStringToString; other types keep the
                // FDO string, with null turned into "".
                doc.DefaultValue = _defaultValue = FdoDataStringToString(dpd.DataType, dpd.DefaultValue);
                doc.AutoGenerated = _autoGenerated = dpd.IsAutoGenerated;
                doc.ReadOnly = _readOnly = dpd.ReadOnly;
                foreach (Item i in WeakParent.Children)
                {
                    if (string.Compare(i.Name, Name, true) == 0)
                    {
                        doc.InternalIdentifier = true;
                        break;
                    }
                }

                doc.Nullable = _nullable = dpd.Nullable;

                // Bounds start from the empty defaults and are overwritten below only for a range
                // constraint with non-null ends.
                doc.MinValue = _minValue;
                doc.MinValueIncluded = _minInclusive;
                doc.MaxValue = _maxValue;
                doc.MaxValueIncluded = _maxInclusive;
                // With no constraint, the type is none (0), so Update(Property) writes back none.
                if (dpd.ValueConstraint == null)
                {
                    _constraintType = 0;
                    doc.ConstraintType = 0;
                }
                else
                {
                    _constraintType = (int)(dpd.ValueConstraint.ConstraintType);
                    doc.ConstraintType = (int)(dpd.ValueConstraint.ConstraintType);
                }
                // The identifier flag is decided by the parent's IdentifierProperties; when the
                // parent is not a FeatureClass or has no list, the flag is false.
                if (Parent as FeatureClass != null && ((FeatureClass)Parent).IdentifierProperties != null)
                {
                    doc.InternalIdentifier = ((FeatureClass)Parent).IdentifierProperties.Contains(Name);
                }
                else
                {
                    doc.InternalIdentifier = false;
                }

                // A range end that is null or IsNull() leaves its bound as "", which
                // Update(Property) treats as an open end. The bounds are stringified without the
                // timestamp form.
                if (dpd.ValueConstraint is PropertyValueConstraintRange)
                {
                    PropertyValueConstraintRange pvcr = (PropertyValueConstraintRange)(dpd.ValueConstraint);
                    if (pvcr.MinValue != null && !pvcr.MinValue.IsNull())
                    {
                        doc.MinValue = _minValue = DataValueToString(pvcr.MinValue, false);
                    }
                    if (pvcr.MaxValue != null && !pvcr.MaxValue.IsNull())
                    {
                        doc.MaxValue = _maxValue = DataValueToString(pvcr.MaxValue, false);
                    }
                    doc.MinValueIncluded = _minInclusive = pvcr.MinInclusive;
                    doc.MaxValueIncluded = _maxInclusive = pvcr.MaxInclusive;
                }
                else if (dpd.ValueConstraint is PropertyValueConstraintList)
                {
                    // Null entries are skipped. Values are stringified with bAddTimeStamp true, so
                    // DateTime entries keep the DataValue's own ToString form, which is later fed
                    // back to DataValueFactory.Convert.
                    PropertyValueConstraintList pvcl = (PropertyValueConstraintList)(dpd.ValueConstraint);

                    foreach (DataValue temp in pvcl.ConstraintList)
                    {
                        if (temp != null)
                        {
                            _valueList.ConstraintValueList.Add(DataValueToString(temp, true));
                        }
                    }
                    // These read the dataType and length already copied above, so they must come
                    // after those assignments.
                    _valueList.dataType = this.dataType;
                    _valueList.length = this.length;
                    doc.ValueList = _valueList;
                }
            }
            else if (proDef is GeometricPropertyDefinition)
            {
                GeometryPropertyAttributesCollection gpc = properties as GeometryPropertyAttributesCollection;
                GeometricPropertyDefinition gpd = (GeometricPropertyDefinition)proDef;
                _geometricPro = gpd;

                gpc.GeometryTypes.Types = geometryType = gpd.GeometryTypes;
                gpc.HasElevation = hasElevation = gpd.HasElevation;
                gpc.HasMeasure = hasMeasure = gpd.HasMeasure;
                gpc.SpatialContext = spatialContext = gpd.SpatialContextAssociation;
            }
            else if (proDef is ObjectPropertyDefinition)
            {
                ObjectPropertyAttributesCollection opc = properties as ObjectPropertyAttributesCollection;
                ObjectPropertyDefinition opd = (ObjectPropertyDefinition)proDef;
                _objPro = opd;

                if (opd.Class != null)
                {
                    // The class's parent name is prefixed so the value can be split again later.
                    // Example: class Street in schema Roads gives "Roads.Street".
                    opc.ClassName = typeOfObject = opd.Class.Parent.Name + "." + opd.Class.Name;
                }
                else
                {
                    opc.ClassName = typeOfObject = string.Empty;
                }
                opc.ListTypeCode = objectType = opd.ObjectType;
                opc.Order = orderType = opd.OrderType;
                // Without an identity property, the name stays "" and the collection's
                // IdentityProperty is not set.
                if (opd.IdentityProperty != null)
                {
                    identityProperty = opd.IdentityProperty.Name;
                    opc.IdentityProperty = opd.IdentityProperty;
                }
            }
            else if (proDef is AssociationPropertyDefinition)
            {
                AssociationPropertyAttributesCollection apc = properties as AssociationPropertyAttributesCollection;
                AssociationPropertyDefinition apd = (AssociationPropertyDefinition)proDef;
                _associatePro = apd;

                if (apd.AssociatedClass != null)
                {
                    // Only the class name is stored here, not its schema.
                    apc.AssociatedClass = associatedClass = apd.AssociatedClass.Name;
                }
                else
                {
                    apc.AssociatedClass = associatedClass = string.Empty;
                }

                apc.DeleteRule = deleteRule = apd.DeleteRule;
                // The collection list is cleared first, and both lists are filled in the same loop
                // so they hold the same names in the same order.
                apc.IdentityProperty.Clear();
                foreach (DataPropertyDefinition idDef in apd.IdentityProperties)
                {
                    _identityProperty.Add(idDef.Name);
                    apc.IdentityProperty.Add(idDef.Name);
                }

                apc.LockCascade = lockCascade = apd.LockCascade;
                apc.Multiplicity = multiplicity = apd.Multiplicity;
                apc.ReverseName = reverseName = apd.ReverseName;
                apc.ReverseMultiplicity = reverseMultiplicity = apd.ReverseMultiplicity;

                // When the collection has no reverse list, _reverseIdentityProperty stays empty,
                // and Update(Property) then clears the definition's reverse identities.
                if (apc.ReverseIdentityProperties != null)
                {
                    apc.ReverseIdentityProperties.Clear();
                    foreach (DataPropertyDefinition idDef in apd.ReverseIdentityProperties)
                    {
                        apc.ReverseIdentityProperties.Add(idDef.Name);
                        _reverseIdentityProperty.Add(idDef.Name);
                    }
                }
            }
		}

        /// <summary>
        /// The properties collection
        /// </summary>
        public PropertyAttributesCollection Properties
        {
            get
            {
                // Each read of a data collection syncs its Owner's IsCreated with this item's, so
                // the editor sees the current creation state.
                if (properties is DataPropertyAttributesCollection)
                {
                    DataPropertyAttributesCollection dpac = properties as DataPropertyAttributesCollection;
                    dpac.Owner.IsCreated = this.IsCreated;
                }

                return this.properties;
            }
            set
            {
                // Replacing the collection does not copy its values into the private fields;
                // Update(params) does that.
                this.properties = value;
            }
        }

		#region  default constructors

		/// <summary>
		/// Constructor used for create operations
		/// </summary>
		/// <param name="name">Property name</param>
		/// <param name="desc">Property Description</param>
		public Property(Item parent, string name, string desc, PropertyPhysicalSettings physicalSettings, bool isCreated) : base (parent, name,desc, isCreated)
		{
            // Same provider-to-limit mapping as the other constructor.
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

            // _propertyType has not been assigned yet, so the factory receives the enum's default
            // value. Callers set the real type and collection through Update(params) or CopyFrom.
            properties = PropertyAttributesCollectionFactory.CreateAttributesCollection(this.PropertyType, this);
            // A null settings argument gets the default physical settings, so
            // _propertyPhysicalSettings is never null after construction.
            if (physicalSettings == null)
            {
                _propertyPhysicalSettings = Autodesk.GeoSpatialManager.GMSchemaEditor.PropertyPhysicalSettings.GetDefaultPropertyPhysicalSettings();
            }
            else
            {
                _propertyPhysicalSettings = physicalSettings;
            }
		}
		#endregion

		/// <summary>
		/// Gets or sets the name of the Schema Element.
		/// </summary>
		public override string Name
		{
			get {return base.Name;}
			// The cascade runs only when the name really changed and the item has three ancestors.
			// It passes the great-grandparent, the grandparent's name, the class name and the old
			// and new names, so other schema elements can follow the rename.
			set
			{
                string oldname = base.Name;
				base.Name = value;

                if (Parent != null && Parent.Parent != null && Parent.Parent.Parent != null && oldname != value)
                {
                    Schema.UpdatePropertyCascade(Parent.Parent.Parent,
                        Parent.Parent.Name, Parent.Name, oldname, value);
                }
			}
		}

        /// <summary>
        /// The parent and name are captured before base.Detach so they stay usable for the cascade
        /// afterwards.
        /// </summary>
        public override void Detach()
        {
            Item parent = Parent;
            string name = Name;

            // Only properties loaded from an existing schema (IsCreated false) are cleared from
            // the FeatureClass's internal state.
            if (IsCreated == false && parent != null && parent is FeatureClass)
            {
                FeatureClass fc = (FeatureClass)parent;
                fc.InternalClear(this);
            }

            base.Detach();

            if (parent != null && parent.Parent != null && parent.Parent.Parent != null)
            {
                Schema.DeletePropertyCascade(parent.Parent.Parent,
                    parent.Parent.Name, parent.Name, name);
            }
        }

        /// <summary>
        /// This changes only the private field of data properties; the attributes collection's
        /// Nullable is not touched.
        /// </summary>
        public void UpdateNullableAttribute()
        {
            if (_propertyType == PropertyType.PropertyType_DataProperty)
            {
                _nullable = false;
            }
        }
		
		/// <summary>
		/// Update the property
		/// </summary>
		public void Update(params object[] args)
		{
            string oldName = Name;
			
			// Assigning Name goes through the overriding setter, so a rename cascades through
			// Schema at this point.
			Name = (string)args[0];
			Description = (string)args[1];
			this._propertyType     = (PropertyType)args[2];
			this._systemGenerated = (bool)(args[3]);
			switch (this._propertyType)
			{
				case PropertyType.PropertyType_DataProperty:
					this._readOnly = (bool)args[4];
					DataPropertyAttributesCollection dpc = (DataPropertyAttributesCollection) args[5];
					// The collection is stored by reference, and _valueList becomes the
					// collection's own ValueList object.
					this.properties = dpc;
					_readOnly = dpc.ReadOnly;
					_dataType = dpc.DataType;
					_length = dpc.Length;
					_defaultValue = dpc.DefaultValue;
					_autoGenerated = dpc.AutoGenerated;
					_nullable = dpc.Nullable;
					_precision = dpc.Precision;
					_scale = dpc.Scale;
					_constraintType = dpc.ConstraintType;
					_minValue = dpc.MinValue;
					_maxValue = dpc.MaxValue;
					_minInclusive = dpc.MinValueIncluded;
					_maxInclusive = dpc.MaxValueIncluded;
					_valueList = dpc.ValueList;
					break;
				case PropertyType.PropertyType_GeometricProperty:
					GeometryPropertyAttributesCollection gpc = (GeometryPropertyAttributesCollection) args[4];
					this.properties = gpc;
					this.geometryType = gpc.GeometryTypes.Types;
					this.hasElevation = gpc.HasElevation;
					this.hasMeasure= gpc.HasMeasure;
					this.spatialContext = gpc.SpatialContext;
					break;
				case PropertyType.PropertyType_ObjectProperty:
					ObjectPropertyAttributesCollection opc = (ObjectPropertyAttributesCollection) args[4];
					this.properties = opc;
					// The object identity property is not copied here; Update(Property) reads it
					// directly from the collection.
					this.typeOfObject = opc.ClassName;
					this.objectType = opc.ListTypeCode;
					this.orderType  = opc.Order;
					break;
				case PropertyType.PropertyType_AssociationProperty:
					AssociationPropertyAttributesCollection apc = (AssociationPropertyAttributesCollection) args[4];
					this.properties = apc;
					this.associatedClass = apc.AssociatedClass;
					this.deleteRule = apc.DeleteRule;
                    // Clearing before refilling makes names removed in the editor disappear from
                    // the list.
                    _identityProperty.Clear();
                    foreach (string identifierProp in apc.IdentityProperty)
                    {
                        _identityProperty.Add(identifierProp);
                    }
					this.lockCascade = apc.LockCascade;
					this.multiplicity = apc.Multiplicity;

					this.reverseName = apc.ReverseName;
					this.reverseMultiplicity = apc.ReverseMultiplicity;

                    _reverseIdentityProperty.Clear();
                    if (apc.ReverseIdentityProperties != null)
                    {
                        foreach (string identifierProp in apc.ReverseIdentityProperties)
                        {
                            _reverseIdentityProperty.Add(identifierProp);
                        }
                    }
					break;
			}

            // IsModified must be set so the next explicit conversion calls Update(Property) and
            // rebuilds the FDO definition.
            this.IsPhysicalMappingModified = this._propertyPhysicalSettings.IsPhysicalMappingChanged;
			base.IsModified = true;

            if (!oldName.Equals(this.Name))
            {
                Schema.UpdatePropertyCascade(Parent.Parent.Parent,
                    Parent.Parent.Name, Parent.Name, oldName, this.Name);
            }
		}
		
		/// <summary>
		/// Writes the private fields into the cached definition of the property's kind, creating a
		/// new definition when none exists. IsModified is cleared only at the end, so a thrown
		/// ErrorException leaves the property modified and the definition partly updated.
		/// </summary>
		public static void Update(Property pro)
		{
			switch(pro._propertyType)
			{
				case PropertyType.PropertyType_DataProperty:
					if(pro._dataPro == null)
					{
						pro._dataPro = new DataPropertyDefinition(pro.Name, pro.Description);
					}
					
					pro._dataPro.Name = pro.Name;
					pro._dataPro.Description = pro.Description;
					pro._dataPro.IsSystem = pro._systemGenerated;

					pro._dataPro.DataType = pro._dataType;
					pro._dataPro.Length = pro._length;
					// Strings and empty defaults are copied unchanged. Other types are converted
					// first: a DateTime default that converts to a null value is stored as "", and
					// anything else is stored as the converted value's ToString.
					if (!string.IsNullOrEmpty(pro._defaultValue) && (pro._dataPro.DataType != DataType.DataType_String))
					{
						// The default values from the UI will always be strings
						// (there is no way to provide a Date default), which is why
						// we check for this case and convert accordingly
						try
						{
                            DataValue tempDv = DataValueFactory.Convert(pro._dataType,
								pro._defaultValue);

                            if (tempDv.IsNull() == true && pro._dataType == DataType.DataType_DateTime)
                            {
                                pro._dataPro.DefaultValue = "";
                            }
                            else
                            {
                                pro._dataPro.DefaultValue = tempDv.ToString();
                            }
						}                        
						catch (Exception E)
						{
                            throw new ErrorException(E.Message);
						}
					}
					else
					{
						pro._dataPro.DefaultValue = pro._defaultValue;
					}
					pro._dataPro.IsAutoGenerated = pro._autoGenerated;
					pro._dataPro.ReadOnly = pro._readOnly;
					pro._dataPro.Nullable = pro._nullable;
					pro._dataPro.Precision = pro._precision;
					pro._dataPro.Scale = pro._scale;
					// check the constraint type 
					if (pro._constraintType == 1)
					{   // for range
						PropertyValueConstraintRange vcRange = new PropertyValueConstraintRange();
						if (!string.IsNullOrEmpty(pro._minValue))
						{
							try
							{
								vcRange.MinValue = DataValueFactory.Convert(pro._dataType,
									pro._minValue);
							}                            
							catch (Exception E)
							{
                                throw new ErrorException("Invalid minimum value for property '" +
                                    pro._dataPro.Name + "' (" + E.Message + ")");
							}
						}
						if (!string.IsNullOrEmpty(pro._maxValue))
						{
							try
							{
								vcRange.MaxValue = DataValueFactory.Convert(pro._dataType,
									pro._maxValue);
							}                            
							catch (Exception E)
							{
                                throw new ErrorException("Invalid maximum value for property '" +
                                    pro._dataPro.Name + "' (" + E.Message + ")");
							}
						}
						vcRange.MaxInclusive = pro._maxInclusive;
						vcRange.MinInclusive = pro._minInclusive;
						pro._dataPro.ValueConstraint = vcRange;
					}
					else if (pro._constraintType == 2)
					{
						// for constraint list collection
						PropertyValueConstraintList vcl = new PropertyValueConstraintList();
						// Each stored string is converted with the current _dataType; a conversion
						// failure here propagates without being wrapped.
						foreach (string val in pro._valueList.ConstraintValueList)
						{
                            vcl.ConstraintList.Add(DataValueFactory.Convert(pro._dataType, val));
						}
						pro._dataPro.ValueConstraint = vcl;
					}
					break;

				case PropertyType.PropertyType_GeometricProperty:

					if(pro._geometricPro == null)
					{
						pro._geometricPro = new GeometricPropertyDefinition(pro.Name, pro.Description);
					}
					
					pro._geometricPro.Name = pro.Name;
					pro._geometricPro.Description = pro.Description;
					pro._geometricPro.IsSystem = pro._systemGenerated;

					pro._geometricPro.GeometryTypes = pro.geometryType;
					pro._geometricPro.HasElevation = pro.hasElevation;
					pro._geometricPro.HasMeasure = pro.hasMeasure;
					pro._geometricPro.SpatialContextAssociation = pro.spatialContext;
					break;

				case PropertyType.PropertyType_ObjectProperty:

					if(pro._objPro == null)
					{
						pro._objPro = new ObjectPropertyDefinition(pro.Name, pro.Description);
					}
					
					pro._objPro.Name = pro.Name;
					pro._objPro.Description = pro.Description;
                    // IndexOf must be greater than 0, so a value with no dot or a leading dot is
                    // used whole as the class name with an empty schema. Example: "Roads.Street"
                    // gives schema "Roads" and class "Street".
                    int paraIdx = pro.typeOfObject.IndexOf('.');
                    string schemaName = "";
                    string className = pro.typeOfObject;
                    if (paraIdx > 0)
                    {
                        schemaName = pro.typeOfObject.Substring(0, paraIdx);
                        className = pro.typeOfObject.Substring(paraIdx + 1);
                    }
					// This requires the property to have three ancestors; the found class is
					// stored as a WeakReference.
					FeatureClass fc = FeatureClass.LocateClass(pro.Parent.Parent.Parent, schemaName, className);
					pro._objPro.Class = FeatureClass.WeakReference(fc);
					pro._objPro.OrderType = pro.orderType;
					pro._objPro.ObjectType = pro.objectType;
					pro._objPro.IdentityProperty = (pro.Properties as ObjectPropertyAttributesCollection).IdentityProperty;
					break;

				case PropertyType.PropertyType_AssociationProperty:
					if(pro._associatePro == null)
					{
						pro._associatePro = new AssociationPropertyDefinition(pro.Name, pro.Description);
					}
					
					pro._associatePro.Name = pro.Name;
					pro._associatePro.Description = pro.Description;
					// The associated class is looked up in the schema named by the grandparent;
					// fc2 repeats the same lookup, and the identity names are resolved on it.
					FeatureClass fc1 = FeatureClass.LocateClass(pro.Parent.Parent.Parent, pro.Parent.Parent.Name, pro.associatedClass);
					pro._associatePro.AssociatedClass = FeatureClass.WeakReference(fc1);
					pro._associatePro.DeleteRule = pro.deleteRule;
					FeatureClass fc2 = FeatureClass.LocateClass(pro.Parent.Parent.Parent, pro.Parent.Parent.Name, pro.associatedClass);
                    pro._associatePro.IdentityProperties.Clear();
                    foreach (string prop in pro._identityProperty)
                    {
                        // Each located property is cast to DataPropertyDefinition, so every
                        // identity name must refer to a data property.
                        pro._associatePro.IdentityProperties.Add((DataPropertyDefinition)(PropertyDefinition)FeatureClass.LocateProperty(fc2, prop));
                    }
					pro._associatePro.LockCascade = pro.lockCascade;
					pro._associatePro.Multiplicity = pro.multiplicity;
					pro._associatePro.ReverseName = pro.reverseName;
					pro._associatePro.ReverseMultiplicity = pro.reverseMultiplicity;
                    pro._associatePro.ReverseIdentityProperties.Clear();
                    foreach (string prop in pro._reverseIdentityProperty)
                    {
						    // Reverse identity names are resolved on this property's own parent
						    // class.
						    pro._associatePro.ReverseIdentityProperties.Add((DataPropertyDefinition)(PropertyDefinition)FeatureClass.LocateProperty((FeatureClass)pro.Parent, prop));
                    }                
            		break;
			}
			// With IsModified false, later conversions return the cached definition without
			// rebuilding it.
			pro.IsModified = false;
		}

        ///<summary>
        ///Transfer Property types to PropertyDefinition
        ///</summary>
        ///<param name="pro">The Property</param>
        ///<returns>PropertyDefinition</returns>
		static public explicit operator PropertyDefinition(Property pro)
		{
            // A null Property converts to null, and any property type other than the four handled
            // kinds also yields null.
            if (pro == null)
            {
                return null;
            }
			switch(pro._propertyType)
			{
				case PropertyType.PropertyType_DataProperty:
					// The cached definition is rebuilt when it is missing or when edits have set
					// IsModified; the same rule applies to every kind below.
					if(pro._dataPro == null || pro.IsModified == true)
					{
						Property.Update(pro);
					}
					return pro._dataPro;

				case PropertyType.PropertyType_GeometricProperty:
					if(pro._geometricPro == null || pro.IsModified == true)
					{
						Property.Update(pro);
					}
					return pro._geometricPro;

				case PropertyType.PropertyType_ObjectProperty:
					if(pro._objPro == null || pro.IsModified == true)
					{
						Property.Update(pro);
					}
					return pro._objPro;

				case PropertyType.PropertyType_AssociationProperty:
					if(pro._associatePro == null || pro.IsModified == true)
					{
						Property.Update(pro);
					}
					return pro._associatePro;
				default:
					return null;
			}

		}

        public override bool Accept(IVisitor visitor, OperatorMode mode, params object[] args)
        {
            // Double dispatch: the visitor receives this item as a Property together with the
            // caller's mode and arguments.
            return visitor.VisitProperty(this, mode, args);
        }

        public override string[] EnumerateCommands()
        {
            // Command identifiers offered for a property node.
            return new string[] {
			    "Property.Delete",
			    "Property.Edit"
            };
        }

        public override string ChildTypeName
        {
            // Properties have no child items, so the child type name is empty.
            get { return ""; }
        }

        /// <summary>
        /// The reverse of Clone: copies the editable state of another Property into this instance.
        /// Physical settings, the cached FDO definitions and the override definition keep their
        /// current values.
        /// </summary>
        public void CopyFrom(Property clone)
        {
            // This assignment goes through the Name setter, so a changed name cascades through
            // Schema.
            Name = clone.Name;
            Description = clone.Description;
            _propertyType = clone._propertyType;
            _systemGenerated = clone._systemGenerated;
            _readOnly = clone._readOnly;
            _dataType = clone._dataType;
            _defaultValue = clone._defaultValue;
            _autoGenerated = clone._autoGenerated;
            _nullable = clone._nullable;
            _length = clone._length;
            _precision = clone._precision;
            _scale = clone._scale;
            _constraintType = clone._constraintType;
            _minValue = clone._minValue;
            _maxValue = clone._maxValue;
            _minInclusive = clone._minInclusive;
            _maxInclusive = clone._maxInclusive;

            // The existing list is emptied and refilled rather than replaced, so any object
            // holding this ConstraintList sees the copied values.
            _valueList.ConstraintValueList.Clear();
            _valueList.dataType = clone._valueList.dataType;
            _valueList.length = clone._valueList.length;

            foreach (string val in clone._valueList.ConstraintValueList)
                _valueList.ConstraintValueList.Add(val);
            geometryType = clone.geometryType;
            hasElevation = clone.hasElevation;
            hasMeasure = clone.hasMeasure;
            spatialContext = clone.spatialContext;

            typeOfObject = clone.typeOfObject;
            objectType = clone.objectType;
            orderType = clone.orderType;
            identityProperty = clone.identityProperty;

            associatedClass = clone.associatedClass;
            deleteRule = clone.deleteRule;
            _identityProperty.Clear();
            foreach (string val in clone._identityProperty)
                _identityProperty.Add(val);
            lockCascade = clone.lockCascade;
            multiplicity = clone.multiplicity;
            reverseName = clone.reverseName;
            reverseMultiplicity = clone.reverseMultiplicity;
            _reverseIdentityProperty.Clear();
            foreach (string val in clone._reverseIdentityProperty)
                _reverseIdentityProperty.Add(val);
            // The collection is cloned, and object and association collections get this instance
            // as their Owner.
            properties = (PropertyAttributesCollection)clone.properties.Clone();
            if (properties is ObjectPropertyAttributesCollection)
            {
                (properties as ObjectPropertyAttributesCollection).Owner = this;
            }
            if (properties is AssociationPropertyAttributesCollection)
            {
                (properties as AssociationPropertyAttributesCollection).Owner = this;
            }
        }

        /// <summary>
        /// Same backing field as PropertyType.
        /// </summary>
        public PropertyType Type
        {
            get { return _propertyType; }
            set { _propertyType = value; }
        }

        public bool SystemGenerated
        {
            get { return _systemGenerated; }
            set { _systemGenerated = value; }
        }

        public bool ReadOnly
        {
            get { return _readOnly; }
            set { _readOnly = value; }
        }

        /// <summary>
        /// These accessors change only the private fields and do not set IsModified, so the cached
        /// FDO definition is rebuilt only once something else marks the property modified.
        /// </summary>
        public string MinValue
        {
            get { return _minValue; }
            set { _minValue = value; }
        }

        public bool MinValueIncluded
        {
            get { return _minInclusive; }
            set { _minInclusive = value; }
        }

        public string MaxValue
        {
            get { return _maxValue; }
            set { _maxValue = value; }
        }

        public bool MaxValueIncluded
        {
            get { return _maxInclusive; }
            set { _maxInclusive = value; }
        }

        public int scale
        {
            get { return _scale; }
            set { _scale = value; }
        }

        public int precision
        {
            get { return _precision; }
            set { _precision = value; }
        }

        public int length
        {
            get { return _length; }
            set { _length = value; }
        }

        public DataType dataType
        {
            get { return _dataType; }
            set { _dataType = value; }
        }

        /// <summary>
        /// Maps to the nullable flag written to the definition's Nullable.
        /// </summary>
        public bool canBeNull
        {
            get { return _nullable; }
            set { _nullable = value; }
        }

        public string DefaultValue
        {
            get { return _defaultValue; }
            set { _defaultValue = value; }
        }

        public bool autoGenerated
        {
            get { return _autoGenerated; }
            set { _autoGenerated = value; }
        }

         #region private Methods

        /// <summary>
        /// dv must not be null. String values are unwrapped from StringValue. DateTime values use
        /// the DataValue text when bAddTimeStamp is true and the .NET DateTime text otherwise.
        /// Every other type uses dv.ToString().
        /// </summary>
        private string DataValueToString(DataValue dv, Boolean bAddTimeStamp)
        {
            string ret;
            DataType type = dv.DataType;

            switch (type)
            {
                case OSGeo.FDO.Schema.DataType.DataType_String:
                    // StringValue's ToString() doesn't return the straight string
                    // we actually need, so grab it before converting it back to
                    // a string.
                    ret = ((StringValue)dv).String;
                    break;
                case OSGeo.FDO.Schema.DataType.DataType_DateTime:
                    if (bAddTimeStamp == true)
                    {
                        ret = dv.ToString();
                    }
                    else
                    {
                        ret = ((DateTimeValue)dv).DateTime.ToString();
                    }
                    break;
                default:
                    ret = dv.ToString();
                    break;
            }

            return ret;
        }
        /// <summary>
        /// Null becomes "". Only non-empty DateTime strings are reparsed and reformatted without
        /// the timestamp form; when conversion throws or yields a null value, the original string
        /// is returned unchanged.
        /// </summary>
        private string FdoDataStringToString(DataType type, string fdoString)
        {
            string ret = fdoString == null ? "" : fdoString;

            if (string.IsNullOrEmpty(fdoString) == false)
            {
                if (type == DataType.DataType_DateTime)
                {
                    try
                    {
                        DataValue value = DataValueFactory.Convert(type, fdoString);

                        if (value != null && value.IsNull() == false)
                        {
                            ret = DataValueToString(value, false);
                        }
                    }
                    catch (System.Exception)
                    {
                    }
                }
            }

            return ret;
        }
        #endregion
	}
}
