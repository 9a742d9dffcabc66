/*
 * Represents a data store node in the schema editor tree; its children are the editor's Schema
 * items, and it also holds the store's FDO connection and settings. The explicit conversion to
 * FeatureSchemaCollection pushes editor changes into the FDO schema collection it holds: new
 * schemas are added, and schemas no longer in the tree are marked deleted. The conversion to
 * PhysicalSchemaMappingCollection works only in schema edit mode. It builds provider-specific
 * override mappings by walking schemas, classes and properties and creating override objects for
 * the parts flagged as modified. The first constructor fills the tree from an existing schema
 * collection and its mappings.
 */
using System;
using System.Collections.Generic;
using System.Text;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Common;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class DataStore : Item
    {
        private string password;        
        private string coordinateSystem;
        private int minX, minY, maxX, maxY;
        private double resolution;
        private string tableSpace;
        private bool m_isConnected; 
        private OSGeo.FDO.Connections.IConnection m_conn;
        /// <summary>
        /// Set to false by the connection constructor and changed only through IsForeign.
        /// </summary>
        private bool m_isForeign; 
        /// <summary>
        /// Starts as an empty collection. The first constructor replaces it with the collection it
        /// is given, and the conversion operator adds schemas to it and marks schemas in it.
        /// </summary>
        private FeatureSchemaCollection _schemaCollection = new FeatureSchemaCollection(null);
        /// <summary>
        /// Set only by the first constructor; it stays null for a store built with the connection
        /// constructor.
        /// </summary>
        private PhysicalSchemaMappingCollection _schemaMappingCollection;
        /// <summary>
        /// Upper bound on the trimmed length of a data store name, applied in ValidateName.
        /// </summary>
        public const int MAX_NAME = 30;

        // Validation parameter
        public override NameValidatingError ValidateName(String input)
        {
            // The base check runs first and its error wins; the length is checked only when the
            // base check passes. For example, a name of 31 characters after trimming gives
            // ErrTooLong, while "  abc  " passes the length check.
            NameValidatingError ret = base.ValidateName(input);
            if ((ret == NameValidatingError.ErrNone) && input.Trim().Length > MAX_NAME)
            {
                return NameValidatingError.ErrTooLong;
            }
            return ret;
        }

        /// <summary>
        /// Removes the first FeatureSchema in the held collection whose name equals schema,
        /// compared case-sensitively. Nothing happens when no name matches.
        /// </summary>
        public void InternalClear(String schema)
        {
            if (_schemaCollection != null)
            {
                foreach (FeatureSchema sc in _schemaCollection)
                {
                    if (sc.Name.Equals(schema))
                    {
                        _schemaCollection.Remove(sc);
                        // Leaves the loop right after the removal instead of going on to enumerate
                        // the collection it just changed.
                        break;
                    }
                }
            }
        }

        public static explicit operator FeatureSchemaCollection(DataStore store)
        {
            // Without a cascade modification, the held collection is returned as it stands.
            if (store.IsCascadModified)
            {
                Schema currentSchema;
                FeatureSchema currentFeatureSchema;

                // add any new feature schemas from the schema editor
                foreach ( Item child in store.Children)
                {
                    currentSchema = (Schema)child;
                    // Relies on Schema's conversion to FeatureSchema. Membership is then tested
                    // with Contains, so a schema that was already added while the editor was open
                    // is not added twice.
                    currentFeatureSchema = (FeatureSchema)currentSchema;
                    // only add the schema if it is not yet in the collection,
                    // a schema may already have been added while the editor was open
                    if (store._schemaCollection.Contains(currentFeatureSchema) == false) 
                    {
                        store._schemaCollection.Add(currentFeatureSchema);
                    }
                }

                // find the schemas that have been deleted via the schema editor
                for (int i = 0; i < store._schemaCollection.Count; i++)
                {
                    // Second pass: for each schema in the collection, search the tree for an equal
                    // FeatureSchema; oldSch stays null when none is found.
                    FeatureSchema oldSch = null;
                    foreach (Item child in store.Children)
                    {
                        Schema curSch = (Schema)child;
                        currentFeatureSchema = (FeatureSchema)curSch;
                        if (currentFeatureSchema.Equals(store._schemaCollection[i]))
                        {
                            oldSch = currentFeatureSchema;
                            break;
                        }
                    }
                    // the schema has been deleted, so mark the element for deletion
                    if (oldSch == null)
                    {
                        // Delete marks the schema rather than removing it, so the collection's
                        // Count does not change and index i stays valid through the loop.
                        store._schemaCollection[i].Delete();
                    }
                }
                // Clears the modified flag once both passes have brought the collection in line
                // with the tree.
                store.IsModified = false;
            }
            return store._schemaCollection;
        }

        public static explicit operator PhysicalSchemaMappingCollection(DataStore store)
        {
            PhysicalSchemaMappingCollection ret = null;
            // Outside schema edit mode this returns null, so callers must handle a null
            // collection.
            if (SchemaEditorForm.Instance().EditorMode == SchemaEditorMode.Edit_Schema_Mode)
            {
                ret = GetPhyscialSchemaMappingForEditSchema(store);
            }
            return ret;
        }

        /// <summary>
        /// Builds a new collection. Unmodified schemas contribute their existing override mapping,
        /// and modified ones get a mapping created if they lack one; class and property overrides
        /// are then added for the modified parts.
        /// </summary>
        protected static PhysicalSchemaMappingCollection GetPhyscialSchemaMappingForEditSchema(DataStore store)
        {
            PhysicalSchemaMappingCollection ret = new PhysicalSchemaMappingCollection();
            OSGeo.FDO.Providers.Rdbms.Override.OvPhysicalSchemaMapping ovPhysicalSchemaMapping;
            
            foreach (Item child in store.Children)
            {
                Schema currentSchema = (Schema)child;
                ovPhysicalSchemaMapping = currentSchema.OvPhysicalMapping;
                
                // existing schema, so just add
                if (!currentSchema.IsPhysicalMappingCascadeModified)
                { // Don't modify the Physical Mapping
                    // A schema that has no existing mapping and no changes contributes nothing.
                    if (ovPhysicalSchemaMapping != null)
                    {
                        ret.Add(ovPhysicalSchemaMapping);
                    }
                    continue;
                }                

                // new schema
                if (ovPhysicalSchemaMapping == null)
                {
                    // Create a new physical mapping
                    if (SchemaEditorForm.ProviderType == SchemaEditorForm.FdoProviderType.Oracle)
                        ovPhysicalSchemaMapping = new Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvPhysicalSchemaMapping(currentSchema.Name);
                    else if (SchemaEditorForm.FdoProviderType.SqlServer == SchemaEditorForm.ProviderType)
                        ovPhysicalSchemaMapping = new Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvPhysicalSchemaMapping(currentSchema.Name);
                    else if (SchemaEditorForm.FdoProviderType.MySql == SchemaEditorForm.ProviderType)
                    {
                        //MySql
                        ovPhysicalSchemaMapping = new OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvPhysicalSchemaMapping(currentSchema.Name);
                    }
                }
                // Only Oracle, SQL Server and MySQL get a new mapping. For any other provider
                // type, including SQLServerSpatial, the mapping stays null and the whole schema is
                // skipped, classes included.
                if (ovPhysicalSchemaMapping != null)
                {
                    // Add this physical mapping
                    ret.Add(ovPhysicalSchemaMapping);
                }
                else
                    continue;

                foreach (Item sub in currentSchema.Children)
                {
                    FeatureClass currentClass = (FeatureClass)sub;
                    // The editor's class settings are used only when no class override exists yet.
                    ClassPhysicalSettings ovPhysicalClassSettings = currentClass.ClassPhysicalSettings;
                    OSGeo.FDO.Providers.Rdbms.Override.OvClassDefinition ovClassDef = currentClass.OvClassDefinition;

                    // Unmodified classes keep whatever their schema mapping already holds, and
                    // their properties are not visited.
                    if (!currentClass.IsPhysicalMappingCascadeModified)
                    {
                        // Don't modify the Physical Mapping
                        continue;
                    }

                    if (ovClassDef == null)
                    {
                        // Create physical class mapping with the physical settings
                        ovClassDef = PhysicalMappingUI.CreateClassPhysicalMapping(ovPhysicalClassSettings, currentClass.Name);
                        
                        // The new class override is added to the schema mapping of the matching
                        // provider. The cast requires that mapping to come from the same provider
                        // as the class override.
                        if (ovClassDef is Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvClassDefinition)
                        {
                            Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvPhysicalSchemaMapping ovPhysicalSchemaMappingOracle = 
                                (Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvPhysicalSchemaMapping)ovPhysicalSchemaMapping;
                            ovPhysicalSchemaMappingOracle.Classes.Add((Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvClassDefinition)ovClassDef);
                        }
                        else if (ovClassDef is Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvClassDefinition)
                        {
                            Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvPhysicalSchemaMapping ovPhysicalSchemaMappingSQLServer = 
                                (Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvPhysicalSchemaMapping)ovPhysicalSchemaMapping;
                            ovPhysicalSchemaMappingSQLServer.Classes.Add((Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvClassDefinition)ovClassDef);
                        }
                        else if (ovClassDef is OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvClassDefinition)
                        {
                            OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvPhysicalSchemaMapping ovPhysicalSchemaMappingMySql = 
                                (OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvPhysicalSchemaMapping)ovPhysicalSchemaMapping;
                            ovPhysicalSchemaMappingMySql.Classes.Add((OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvClassDefinition)ovClassDef);
                        }
                    }

                    // Properties are visited even when the class override already existed, but
                    // only those flagged as modified are processed.
                    foreach (Item property in currentClass.Children)
                    {
                        Property currentProperty = (Property)property;
                        OSGeo.FDO.Providers.Rdbms.Override.IOvPropertyDefinition ovPropertyDef = currentProperty.IOvPropertyDefinition;
                        PropertyPhysicalSettings ovPropertyPhysicalSettings = currentProperty.PropertyPhysicalSettings;

                        if (currentProperty.IsPhysicalMappingModified) // need to export physical settings
                        {
                            // Object properties get the referenced class name as a column prefix,
                            // unless RemovePrefix is set, and only when both names are non-empty.
                            // For example, ObjectReferencedClassName "Parcel" and ColumnName "ID"
                            // become "Parcel_ID". The settings object itself is changed, before
                            // the property override is created from it.
                            if (ovPropertyPhysicalSettings.PropertyType == OSGeo.FDO.Schema.PropertyType.PropertyType_ObjectProperty && !ovPropertyPhysicalSettings.RemovePrefix && 
                                ovPropertyPhysicalSettings.ObjectReferencedClassName.Length > 0 && ovPropertyPhysicalSettings.ColumnName.Length > 0)
                            {
                                ovPropertyPhysicalSettings.ColumnName = ovPropertyPhysicalSettings.ObjectReferencedClassName + "_" + ovPropertyPhysicalSettings.ColumnName;
                            }

                            // An existing property override is kept as it is. A new one is created
                            // from the settings and added to the class override of the same
                            // provider, which again requires the class and property overrides to
                            // come from one provider.
                            if (ovPropertyDef == null)
                            {
                                // Create physical property mapping with the physical settings
                                ovPropertyDef = PhysicalMappingUI.CreatePropertyPhysicalMapping(ovPropertyPhysicalSettings, currentProperty.Name);

                                if (ovPropertyDef is Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.IOvPropertyDefinition)
                                {
                                    Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvClassDefinition ovClassDefOracle = 
                                        (Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvClassDefinition)ovClassDef;
                                    ovClassDefOracle.Properties.Add((Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.IOvPropertyDefinition)ovPropertyDef);
                                }
                                else if (ovPropertyDef is Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.IOvPropertyDefinition)
                                {
                                    Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvClassDefinition ovClassDefSQLServer = 
                                        (Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvClassDefinition)ovClassDef;
                                    ovClassDefSQLServer.Properties.Add((Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.IOvPropertyDefinition)ovPropertyDef);
                                }
                                else if (ovPropertyDef is OSGeo.FDO.Providers.Rdbms.Override.MySQL.IOvPropertyDefinition)
                                {
                                    OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvClassDefinition ovClassDefMySQL = 
                                        (OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvClassDefinition)ovClassDef;
                                    ovClassDefMySQL.Properties.Add((OSGeo.FDO.Providers.Rdbms.Override.MySQL.IOvPropertyDefinition)ovPropertyDef);
                                }
                                                                    
                            }
                            
                            // For SQL Server, a modified property listed among the class's
                            // identifier properties becomes the identity column. Its
                            // globally-unique flag, increment and seed are copied onto the class
                            // override, whether the property override is new or existing.
                            if (SchemaEditorForm.ProviderType == SchemaEditorForm.FdoProviderType.SqlServer)
                            {
                                // if the property is an identifier property then make it the class identity property, else skip it
                                if (currentClass.IdentifierProperties.Contains(currentProperty.Name))
                                {
                                    // The casts require SQL Server property settings and a SQL
                                    // Server class override.
                                    PropertyPhysicalSettings4SqlServer propertyPhysicalSettings = (PropertyPhysicalSettings4SqlServer)ovPropertyPhysicalSettings;
                                    propertyPhysicalSettings.IsIdentityProperty = true;
                                    Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvClassDefinition ovClassDefSQLServer = 
                                        (Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvClassDefinition)ovClassDef;
                                    ovClassDefSQLServer.IdentityIsGloballyUnique = propertyPhysicalSettings.GloballyUnique;
                                    ovClassDefSQLServer.IdentityIncrement = propertyPhysicalSettings.IdentityIncrement;
                                    ovClassDefSQLServer.IdentitySeed = propertyPhysicalSettings.IdentitySeed;
                                }
                            }
                        }
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// Returns the mapping collection given to the first constructor, not the one the
        /// conversion operator builds. It is null for stores made by the connection constructor.
        /// </summary>
        public OSGeo.FDO.Commands.Schema.PhysicalSchemaMappingCollection SchemaMappings
        {
            get
            {
                return _schemaMappingCollection;
            }
        }

        #region Constructors
        /// <summary>
        /// Chains to the connection constructor with no connection, the store not connected and
        /// created set to true. It then swaps in the given collection and adds one Schema child per
        /// FeatureSchema.
        /// </summary>
        public DataStore(Item parent, String name, String desc, FeatureSchemaCollection collection, PhysicalSchemaMappingCollection schemaMappingCollection)
            : this(parent, name, desc, null, false, true)
        {
            _schemaCollection = collection;
            _schemaMappingCollection = schemaMappingCollection;
            foreach (FeatureSchema fschema in collection)
            {
                // Looks up the schema's existing override mapping by provider name and schema
                // name. When none is found this is null, and the Schema is built without a
                // mapping.
                OSGeo.FDO.Providers.Rdbms.Override.OvPhysicalSchemaMapping ovSchemaMapping = PhysicalMappingUtil.GetOvPhysicalMapping(schemaMappingCollection, SchemaEditorForm.ProviderName, fschema.Name);
                // The new Schema is not kept in a local; it receives this store as its parent. The
                // last argument is true when the element state, after resetUsed, is Unchanged.
                new Schema(this, fschema, ovSchemaMapping, SchemaElementStateExHelper.resetUsed(fschema.ElementState) == SchemaElementState.SchemaElementState_Unchanged);
            }
        }

        /// <summary>
        /// Uses the same field as the read-only Connection property; setting it does not change
        /// IsConnected.
        /// </summary>
        public OSGeo.FDO.Connections.IConnection FDOConnection
        {
            get
            {
                return m_conn;
            }
            set
            {
                m_conn = value;
            }
        }

        /// <summary>
        /// Name and Description are assigned again after the base constructor runs, and the store
        /// starts as not foreign.
        /// </summary>
        public DataStore(Item parent, String name, String desc, OSGeo.FDO.Connections.IConnection conn, bool isConnected, bool isCreated)
            : base(parent, name, desc, isCreated)
        {
            Name = name;
            Description = desc;
            m_isConnected = isConnected;
            m_conn = conn;
            m_isForeign = false;            
        }
        #endregion

        #region IVisitable Members
        /// <summary>
        /// Double dispatch: the visitor's VisitDataStore does the work, and its result is returned.
        /// </summary>
        public override bool Accept(IVisitor visitor, OperatorMode mode, params object[] args)
        {
            return visitor.VisitDataStore(this, mode, args);
        }
        #endregion

        /// <summary>
        /// Command identifiers offered for this node: a new schema, a schema import and an XML
        /// export.
        /// </summary>
        public override string[] EnumerateCommands()
        {
            return new string[] { 
                "Schema.New", 
                "File.ImportSchema",
                "File.ExportXML"};
        }

        public bool IsForeign
        {
            get { return m_isForeign; }
            set { m_isForeign = value; }
        }

        public override String ChildTypeName
        {
            // Localized label used for the children of this node.
            get { return LocalizedStrings.GetString("Default.SchemaName"); }
        }

        public String Password
        {
            get { return this.password; }
            set { this.password = value; }
        }

        public string CoordinateSystem
        {
            get { return this.coordinateSystem; }
            set { this.coordinateSystem = value; }
        }

        public int MinX
        {
            get { return this.minX; }
            set { this.minX = value; }
        }

        public int MinY
        {
            get { return this.minY; }
            set { this.minY = value; }
        }

        public int MaxX
        {
            get { return this.maxX; }
            set { this.maxX = value; }
        }

        public int MaxY
        {
            get { return this.maxY; }
            set { this.maxY = value; }
        }

        public double Resolution
        {
            get { return this.resolution; }
            set { this.resolution = value; }
        }

        public String TableSpace
        {
            get { return this.tableSpace; }
            set { this.tableSpace = value; }
        }

        public bool IsConnected
        {
            get { return this.m_isConnected; }
            set { m_isConnected = value; }
        }

        /// <summary>
        /// Read-only view of the same connection that FDOConnection exposes.
        /// </summary>
        public OSGeo.FDO.Connections.IConnection Connection
        {
            get { return m_conn; }
        }

    /// <summary>
    /// Tree nodes for this item are DataStoreNode instances.
    /// </summary>
    public override ItemTreeNode CreateTreeNode()
    {
        return new DataStoreNode(this);
    }
    }
}
