/*
 * Converts between the editor's physical-mapping settings objects and the FDO RDBMS schema
 * override objects, for three providers: Oracle, SQL Server and MySQL. The Get methods read an
 * existing override class or property and copy its values into a settings object passed by ref.
 * The Create methods build new override objects from a settings object. Each provider has its own
 * override types in a separate namespace, so every operation is written once per provider with the
 * same shape. Enum values are translated through switch or if/else chains that end in a fallback
 * value. All methods are static and share no state.
 */
using System;

using OSGeo.FDO;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Providers.Rdbms.Override;

using Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle;
using Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer;
using OSGeo.FDO.Providers.Rdbms.Override.MySQL;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// Holds only static methods and no fields, so callers use it without creating an instance and
    /// calls do not depend on each other or on their order.
    /// </summary>
    public class PhysicalMappingUIImp
    {        
        #region Get physical setting

        /// <summary>
        /// Fills the Oracle settings from an Oracle override class: table name, table mapping type,
        /// owner, database, tablespace and primary key name. The strings are copied as they are, so
        /// a null in the override table stays null in the settings. The SQL Server and MySQL
        /// readers below turn null into an empty string instead.
        /// </summary>
        public static void GetClassPhysicalMappingSettingOracle(Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvClassDefinition ovClass, ref ClassPhysicalSettings4Oracle oracleUISetting)
        {
            // With no class or no table there is nothing to read, so the method returns at once
            // and the caller's settings keep whatever values they held before the call.
            if (ovClass == null || ovClass.Table == null)
            {
                return;
            }

            Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvTable table = ovClass.Table;
            oracleUISetting.TableName = table.Name;
            // Standard becomes BaseTable and ConcreteTable stays ConcreteTable. Any other mapping
            // value also becomes ConcreteTable, so the UI only ever sees these two choices. For
            // example, a class with some third mapping value shows as ConcreteTable, and
            // CreateClassPhysicalMappingOracle would then write it back as ConcreteTable.
            switch (ovClass.TableMapping)
            {
                case OvTableMappingType.ConcreteTable:
                    oracleUISetting.TableType = ClassPhysicalSettings.TableMappingType.ConcreteTable;
                    break;
                case OvTableMappingType.Standard:
                    oracleUISetting.TableType = ClassPhysicalSettings.TableMappingType.BaseTable;
                    break;
                default:
                    oracleUISetting.TableType = ClassPhysicalSettings.TableMappingType.ConcreteTable;
                    break;
            }
            oracleUISetting.Owner = table.Owner;
            oracleUISetting.DataBase = table.Database;
            oracleUISetting.TableSpace = table.Tablespace;
            oracleUISetting.PrimaryKeyName = table.PKeyName;
        }

        /// <summary>
        /// Fills the SQL Server settings from a SQL Server override class. It copies the table name
        /// and mapping type, the database, owner, primary key and the three filegroups from the
        /// table, and the identity options from the class itself. It also translates the
        /// text-in-row option. It has the same early return as the Oracle reader when the class or
        /// its table is null.
        /// </summary>
        public static void GetClassPhysicalMappingSettingSqlServer(Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvClassDefinition ovClass, ref ClassPhysicalSettings4SqlServer sqlServerUISetting)
        {
            if (ovClass == null || ovClass.Table == null)
            {
                return;
            }

            Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvTable table = ovClass.Table;     
            sqlServerUISetting.TableName = table.Name;
            // Uses the same two-way mapping as the Oracle reader: Standard becomes BaseTable, and
            // ConcreteTable or any other value becomes ConcreteTable.
            switch (ovClass.TableMapping)
            {
                case OvTableMappingType.ConcreteTable:
                    sqlServerUISetting.TableType = ClassPhysicalSettings.TableMappingType.ConcreteTable;
                    break;
                case OvTableMappingType.Standard:
                    sqlServerUISetting.TableType = ClassPhysicalSettings.TableMappingType.BaseTable;
                    break;
                default:
                    sqlServerUISetting.TableType = ClassPhysicalSettings.TableMappingType.ConcreteTable;
                    break;
            }
            // Each null string becomes "", so UI fields receive empty text rather than null. For
            // example, a table with no index filegroup yields IndexFileGroup == "".
            sqlServerUISetting.DataBase = table.Database == null ? "" : table.Database;
            sqlServerUISetting.IndexFileGroup = table.IndexFilegroup == null ? "" : table.IndexFilegroup;
            sqlServerUISetting.Owner = table.Owner == null ? "" : table.Owner;
            sqlServerUISetting.PrimaryKeyName = table.PKeyName == null ? "" : table.PKeyName;
            sqlServerUISetting.TableFileGroup = table.TableFilegroup == null ? "" : table.TableFilegroup;
            sqlServerUISetting.TextFileGroup = table.TextFilegroup == null ? "" : table.TextFilegroup;
            // The identity flag, seed and increment are read from the class definition, not from
            // its table, and they are copied without conversion.
            sqlServerUISetting.GloballyUnique = ovClass.IdentityIsGloballyUnique;
            sqlServerUISetting.IdentitySeed = ovClass.IdentitySeed;
            sqlServerUISetting.IdentityIncrement = ovClass.IdentityIncrement;
            // Only InRow and NotInRow map to their UI counterparts. Unspecified, and any other
            // value, becomes TextInRowType.Unspecified.
            if (table.TextInRow == OvTextInRowOption.InRow)
            {
                sqlServerUISetting.TextInRow = ClassPhysicalSettings4SqlServer.TextInRowType.InRow;
            }
            else if (table.TextInRow == OvTextInRowOption.NotInRow)
            {
                sqlServerUISetting.TextInRow = ClassPhysicalSettings4SqlServer.TextInRowType.NotInRow;
            }
            else
            {
                sqlServerUISetting.TextInRow = ClassPhysicalSettings4SqlServer.TextInRowType.Unspecified;
            }
        }

        /// <summary>
        /// Fills the MySQL settings from a MySQL override class: table name, mapping type,
        /// database, data and index directories, primary key name and storage engine. It returns
        /// early with the settings untouched when the class or its table is null.
        /// </summary>
        public static void GetClassPhysicalMappingSettingMySql(OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvClassDefinition ovClass, ref ClassPhysicalSettings4MySql mySqlUISetting)
        {
            if (ovClass == null || ovClass.Table == null)
            {
                return;
            }

            OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvTable table = ovClass.Table;
            mySqlUISetting.TableName = table.Name;
            switch (ovClass.TableMapping)
            {
                case OvTableMappingType.ConcreteTable:
                    mySqlUISetting.TableType = ClassPhysicalSettings.TableMappingType.ConcreteTable;
                    break;
                case OvTableMappingType.Standard:
                    mySqlUISetting.TableType = ClassPhysicalSettings.TableMappingType.BaseTable;
                    break;
                default:
                    mySqlUISetting.TableType = ClassPhysicalSettings.TableMappingType.ConcreteTable;
                    break;
            }
            // Null strings become "", as in the SQL Server reader, so a table with no data
            // directory gives DataDirectory == "".
            mySqlUISetting.DataBase = table.Database == null ? "" : table.Database;
            mySqlUISetting.DataDirectory = table.DataDirectory == null ? "" : table.DataDirectory;
            mySqlUISetting.IndexDirectory = table.IndexDirectory == null ? "" : table.IndexDirectory;
            mySqlUISetting.PrimaryKeyName = table.PKeyName == null ? "" : table.PKeyName;            
            // Each override engine value maps to the UI value of matching meaning. The provider's
            // Set_BDB becomes BDB and FEDERATED becomes Federated. Any value the chain does not
            // list, including the override's own Unknown, becomes StorageEngineType.Unknown.
            if (table.StorageEngine == OvStorageEngineType.Archive)
            {
                mySqlUISetting.StorageEngine = ClassPhysicalSettings4MySql.StorageEngineType.Archive;
            }
            else if (table.StorageEngine == OvStorageEngineType.Set_BDB)
            {
                mySqlUISetting.StorageEngine = ClassPhysicalSettings4MySql.StorageEngineType.BDB;
            }
            else if (table.StorageEngine == OvStorageEngineType.CSV)
            {
                mySqlUISetting.StorageEngine = ClassPhysicalSettings4MySql.StorageEngineType.CSV;
            }
            else if (table.StorageEngine == OvStorageEngineType.Example)
            {
                mySqlUISetting.StorageEngine = ClassPhysicalSettings4MySql.StorageEngineType.Example;
            }
            else if (table.StorageEngine == OvStorageEngineType.FEDERATED)
            {
                mySqlUISetting.StorageEngine = ClassPhysicalSettings4MySql.StorageEngineType.Federated;
            }
            else if (table.StorageEngine == OvStorageEngineType.InnoDB)
            {
                mySqlUISetting.StorageEngine = ClassPhysicalSettings4MySql.StorageEngineType.InnoDB;
            }
            else if (table.StorageEngine == OvStorageEngineType.ISAM)
            {
                mySqlUISetting.StorageEngine = ClassPhysicalSettings4MySql.StorageEngineType.ISAM;
            }
            else if (table.StorageEngine == OvStorageEngineType.Memory)
            {
                mySqlUISetting.StorageEngine = ClassPhysicalSettings4MySql.StorageEngineType.Memory;
            }
            else if (table.StorageEngine == OvStorageEngineType.Merge)
            {
                mySqlUISetting.StorageEngine = ClassPhysicalSettings4MySql.StorageEngineType.Merge;
            }
            else if (table.StorageEngine == OvStorageEngineType.MyISAM)
            {
                mySqlUISetting.StorageEngine = ClassPhysicalSettings4MySql.StorageEngineType.MyISAM;
            }
            else if (table.StorageEngine == OvStorageEngineType.NDB_Clustered)
            {
                mySqlUISetting.StorageEngine = ClassPhysicalSettings4MySql.StorageEngineType.NDB_Clustered;
            }
            else
            {
                mySqlUISetting.StorageEngine = ClassPhysicalSettings4MySql.StorageEngineType.Unknown;
            }           
        }

        /// <summary>
        /// Fills Oracle property settings from an override property, choosing the branch by its
        /// runtime type: data, object or geometric. Each branch sets PropertyType and ColumnName.
        /// ColumnName is not preset here, so if the property matches none of the three types, the
        /// settings keep their earlier values. The same holds for ColumnName when an object
        /// property's mapping is neither single nor concrete.
        /// </summary>
        public static void GetPropertyPhysicalMappingSettingOracle(Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.IOvPropertyDefinition iovPropDef, ref PropertyPhysicalSettings4Oracle propSetting)
        {
            if (iovPropDef == null)
            {
                return;
            }

            // For a data property, the column name comes from its Column. Column must be set,
            // because col.Name is read without a null check and a null Column throws a
            // NullReferenceException.
            if (iovPropDef is Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvDataPropertyDefinition)
            {                
                propSetting.PropertyType = OSGeo.FDO.Schema.PropertyType.PropertyType_DataProperty;
                Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvDataPropertyDefinition dataProp = (Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvDataPropertyDefinition)iovPropDef;
                Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvColumn col = dataProp.Column;
                propSetting.ColumnName = col.Name;
            }
            else if (iovPropDef is Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvObjectPropertyDefinition)
            {
                propSetting.PropertyType = OSGeo.FDO.Schema.PropertyType.PropertyType_ObjectProperty;
                Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvObjectPropertyDefinition objProp = (Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvObjectPropertyDefinition)iovPropDef;
                Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.IOvPropertyMappingDefinition mapDef = objProp.MappingDefinition;
                // A single mapping reports its Prefix as the column name, and a concrete mapping
                // reports its Name. The Create methods below store the same value in both Name and
                // Prefix of a single mapping. So ColumnName "ADDR" written by
                // CreatePropertyPhysicalMappingOracle reads back here as "ADDR".
                if (mapDef is Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvPropertyMappingSingle)
                {
                    Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvPropertyMappingSingle singleMapDef = (Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvPropertyMappingSingle)mapDef;
                    propSetting.ColumnName = singleMapDef.Prefix;
                }
                else if (mapDef is Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvPropertyMappingConcrete)
                {
                    propSetting.ColumnName = mapDef.Name;
                }
            }
            else if (iovPropDef is Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvGeometricPropertyDefinition)
            {
                // For a geometric property, only the column name is read. The Oracle settings get
                // no column type or content type here, unlike the SQL Server and MySQL readers.
                propSetting.PropertyType = OSGeo.FDO.Schema.PropertyType.PropertyType_GeometricProperty;
                Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvGeometricPropertyDefinition dataProp = (Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvGeometricPropertyDefinition)iovPropDef;
                Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvGeometricColumn col = dataProp.Column;
                propSetting.ColumnName = col.Name;
            }
        }

        /// <summary>
        /// Fills SQL Server property settings from an override property. For geometric properties
        /// it also translates the geometric column type and content type. It returns without
        /// changes when the property is null.
        /// </summary>
        public static void GetPropertyPhysicalMappingSettingSqlServer(Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.IOvPropertyDefinition iovPropDef, ref PropertyPhysicalSettings4SqlServer propSetting)
        {
            if (iovPropDef == null)
            {
                return;
            }

            // ColumnName is first seeded with the property's own name, and the branches below
            // overwrite it. If no branch applies, for example an object property whose mapping is
            // neither single nor concrete, ColumnName stays equal to the property name.
            propSetting.ColumnName = iovPropDef.Name;
            if (iovPropDef is Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvDataPropertyDefinition)
            {
                propSetting.PropertyType = OSGeo.FDO.Schema.PropertyType.PropertyType_DataProperty;

                Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvDataPropertyDefinition dataProp = (Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvDataPropertyDefinition)iovPropDef;
                Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvColumn col = dataProp.Column;
                propSetting.ColumnName = col.Name;
            }
            else if (iovPropDef is Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvObjectPropertyDefinition)
            {
                propSetting.PropertyType = OSGeo.FDO.Schema.PropertyType.PropertyType_ObjectProperty;
                Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvObjectPropertyDefinition objProp = (Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvObjectPropertyDefinition)iovPropDef;
                Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.IOvPropertyMappingDefinition mapDef = objProp.MappingDefinition;
                // Same rule as the Oracle reader: single mapping gives Prefix, concrete mapping
                // gives Name, and any other mapping leaves the seeded property name.
                if (mapDef is Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvPropertyMappingSingle)
                {
                    Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvPropertyMappingSingle singleMapDef = (Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvPropertyMappingSingle)mapDef;
                    propSetting.ColumnName = singleMapDef.Prefix;
                }
                else if (mapDef is Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvPropertyMappingConcrete)
                {
                    propSetting.ColumnName = mapDef.Name;
                }
            }
            else if (iovPropDef is Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvGeometricPropertyDefinition)
            {
                propSetting.PropertyType = OSGeo.FDO.Schema.PropertyType.PropertyType_GeometricProperty;
                Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvGeometricPropertyDefinition dataProp = (Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvGeometricPropertyDefinition)iovPropDef;
                Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvGeometricColumn col = dataProp.Column;
                propSetting.ColumnName = col.Name;

                // Column types BLOB, Built_In, CLOB and String map to the same-named
                // ColumnTypeType values. Any other column type, including Default, becomes
                // ColumnTypeType.Default.
                if (dataProp.GeometricColumnType == OvGeometricColumnType.BLOB)
                {
                    propSetting.ColumnType = ColumnTypeType.BLOB;
                }
                else if (dataProp.GeometricColumnType == OvGeometricColumnType.Built_In)
                {
                    propSetting.ColumnType = ColumnTypeType.Built_In;
                }
                else if (dataProp.GeometricColumnType == OvGeometricColumnType.CLOB)
                {
                    propSetting.ColumnType = ColumnTypeType.CLOB;
                }
                else if (dataProp.GeometricColumnType == OvGeometricColumnType.String)
                {
                    propSetting.ColumnType = ColumnTypeType.String;
                }
                else
                {
                    propSetting.ColumnType = ColumnTypeType.Default;
                }

                // Content types AGF, AGF_Text, Built_In, WKB and WKT map to the same-named
                // ContentTypeType values. Anything else becomes ContentTypeType.Default. This
                // chain runs independently of the column-type chain above it.
                if (dataProp.GeometricContentType == OvGeometricContentType.AGF)
                {
                    propSetting.ContentType = ContentTypeType.AGF;
                }
                else if (dataProp.GeometricContentType == OvGeometricContentType.AGF_Text)
                {
                    propSetting.ContentType = ContentTypeType.AGF_Text;
                }
                else if (dataProp.GeometricContentType == OvGeometricContentType.Built_In)
                {
                    propSetting.ContentType = ContentTypeType.Built_In;
                }
                else if (dataProp.GeometricContentType == OvGeometricContentType.WKB)
                {
                    propSetting.ContentType = ContentTypeType.WKB;
                }
                else if (dataProp.GeometricContentType == OvGeometricContentType.WKT)
                {
                    propSetting.ContentType = ContentTypeType.WKT;
                }
                else
                {
                    propSetting.ContentType = ContentTypeType.Default;
                }
            }
        }

        /// <summary>
        /// Fills MySQL property settings using the same steps as the SQL Server reader: it seeds
        /// ColumnName from the property name, branches on data, object or geometric, and for
        /// geometric properties translates the column and content types with Default as the
        /// fallback.
        /// </summary>
        public static void GetPropertyPhysicalMappingSettingMySql(OSGeo.FDO.Providers.Rdbms.Override.MySQL.IOvPropertyDefinition iovPropDef, ref PropertyPhysicalSettings4MySql propSetting)
        {
            if (iovPropDef == null)
            {
                return;
            }

            // The seeded name is what remains in ColumnName when the property is none of the three
            // known kinds, or its object mapping is of another kind.
            propSetting.ColumnName = iovPropDef.Name;
            if (iovPropDef is OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvDataPropertyDefinition)
            {
                propSetting.PropertyType = OSGeo.FDO.Schema.PropertyType.PropertyType_DataProperty;

                OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvDataPropertyDefinition dataProp = (OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvDataPropertyDefinition)iovPropDef;
                OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvColumn col = dataProp.Column;
                propSetting.ColumnName = col.Name;
            }
            else if (iovPropDef is OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvObjectPropertyDefinition)
            {
                propSetting.PropertyType = OSGeo.FDO.Schema.PropertyType.PropertyType_ObjectProperty;
                OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvObjectPropertyDefinition objProp = (OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvObjectPropertyDefinition)iovPropDef;
                OSGeo.FDO.Providers.Rdbms.Override.MySQL.IOvPropertyMappingDefinition mapDef = objProp.MappingDefinition;
                if (mapDef is OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvPropertyMappingSingle)
                {
                    OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvPropertyMappingSingle singleMapDef = (OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvPropertyMappingSingle)mapDef;
                    propSetting.ColumnName = singleMapDef.Prefix;
                }
                else if (mapDef is OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvPropertyMappingConcrete)
                {
                    propSetting.ColumnName = mapDef.Name;
                }
            }
            else if (iovPropDef is OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvGeometricPropertyDefinition)
            {
                propSetting.PropertyType = OSGeo.FDO.Schema.PropertyType.PropertyType_GeometricProperty;
                OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvGeometricPropertyDefinition dataProp = (OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvGeometricPropertyDefinition)iovPropDef;
                OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvGeometricColumn col = dataProp.Column;
                propSetting.ColumnName = col.Name;

                // Unlisted geometric column types fall back to ColumnTypeType.Default, as in the
                // SQL Server reader.
                if (dataProp.GeometricColumnType == OvGeometricColumnType.BLOB)
                {
                    propSetting.ColumnType = ColumnTypeType.BLOB;
                }
                else if (dataProp.GeometricColumnType == OvGeometricColumnType.Built_In)
                {
                    propSetting.ColumnType = ColumnTypeType.Built_In;
                }
                else if (dataProp.GeometricColumnType == OvGeometricColumnType.CLOB)
                {
                    propSetting.ColumnType = ColumnTypeType.CLOB;
                }
                else if (dataProp.GeometricColumnType == OvGeometricColumnType.String)
                {
                    propSetting.ColumnType = ColumnTypeType.String;
                }
                else
                {
                    propSetting.ColumnType = ColumnTypeType.Default;
                }

                // Unlisted content types fall back to ContentTypeType.Default.
                if (dataProp.GeometricContentType == OvGeometricContentType.AGF)
                {
                    propSetting.ContentType = ContentTypeType.AGF;
                }
                else if (dataProp.GeometricContentType == OvGeometricContentType.AGF_Text)
                {
                    propSetting.ContentType = ContentTypeType.AGF_Text;
                }
                else if (dataProp.GeometricContentType == OvGeometricContentType.Built_In)
                {
                    propSetting.ContentType = ContentTypeType.Built_In;
                }
                else if (dataProp.GeometricContentType == OvGeometricContentType.WKB)
                {
                    propSetting.ContentType = ContentTypeType.WKB;
                }
                else if (dataProp.GeometricContentType == OvGeometricContentType.WKT)
                {
                    propSetting.ContentType = ContentTypeType.WKT;
                }
                else
                {
                    propSetting.ContentType = ContentTypeType.Default;
                }
            }
        }
        #endregion

        #region Create physical Mapping

        /// <summary>
        /// Builds a new Oracle override class named featClassName, whose table is named after the
        /// settings' TableName. It copies owner, database, tablespace and primary key name onto
        /// that table. It always returns a new object and never null, and it reverses
        /// GetClassPhysicalMappingSettingOracle for these fields.
        /// </summary>
        public static Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvClassDefinition CreateClassPhysicalMappingOracle(ClassPhysicalSettings4Oracle oraUISetting, string featClassName)
        {
            Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvClassDefinition ovClass = new Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvClassDefinition();
            ovClass.Name = featClassName;
            // BaseTable becomes Standard. ConcreteTable, or any other UI value, becomes
            // ConcreteTable, which is the inverse of the reader's switch.
            switch (oraUISetting.TableType)
            {
                case ClassPhysicalSettings.TableMappingType.BaseTable:
                    ovClass.TableMapping = OvTableMappingType.Standard;
                    break;
                case ClassPhysicalSettings.TableMappingType.ConcreteTable:
                    ovClass.TableMapping = OvTableMappingType.ConcreteTable;
                    break;
                default:
                    ovClass.TableMapping = OvTableMappingType.ConcreteTable;
                    break;
            }

            // The table is built with its name and fully populated before it is attached to the
            // class at the end.
            Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvTable table = new Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvTable(oraUISetting.TableName);
            table.Owner = oraUISetting.Owner;
            table.Database = oraUISetting.DataBase;
            table.Tablespace = oraUISetting.TableSpace;
            table.PKeyName = oraUISetting.PrimaryKeyName;
            ovClass.Table = table;

            return ovClass;
        }

        /// <summary>
        /// Builds a new SQL Server override class named featClassName with a table named after
        /// TableName. It copies owner, database, primary key, the index, table and text filegroups,
        /// and the text-in-row option. The strings are passed on as they stand, so the empty
        /// strings produced by the reader are written back as empty strings.
        /// </summary>
        public static Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvClassDefinition CreateClassPhysicalMappingSqlServer(ClassPhysicalSettings4SqlServer sqlServerUISetting, string featClassName)
        {
            Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvClassDefinition ovClass = new Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvClassDefinition();
            ovClass.Name = featClassName;
            // Same reverse mapping as the Oracle builder: BaseTable gives Standard, and everything
            // else gives ConcreteTable.
            switch (sqlServerUISetting.TableType)
            {
                case ClassPhysicalSettings.TableMappingType.BaseTable:
                    ovClass.TableMapping = OvTableMappingType.Standard;
                    break;
                case ClassPhysicalSettings.TableMappingType.ConcreteTable:
                    ovClass.TableMapping = OvTableMappingType.ConcreteTable;
                    break;
                default:
                    ovClass.TableMapping = OvTableMappingType.ConcreteTable;
                    break;
            }

            Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvTable table = new Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvTable(sqlServerUISetting.TableName);
            table.Owner = sqlServerUISetting.Owner;
            table.Database = sqlServerUISetting.DataBase;
            table.PKeyName = sqlServerUISetting.PrimaryKeyName;
            table.IndexFilegroup = sqlServerUISetting.IndexFileGroup;
            table.TableFilegroup = sqlServerUISetting.TableFileGroup;
            table.TextFilegroup = sqlServerUISetting.TextFileGroup;
            // InRow and NotInRow map straight across. Unspecified, or any other UI value, becomes
            // OvTextInRowOption.Unspecified, which mirrors the reader's chain.
            if (sqlServerUISetting.TextInRow == ClassPhysicalSettings4SqlServer.TextInRowType.InRow)
            {
                table.TextInRow = Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvTextInRowOption.InRow;
            }
            else if (sqlServerUISetting.TextInRow == ClassPhysicalSettings4SqlServer.TextInRowType.NotInRow)
            {
                table.TextInRow = Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvTextInRowOption.NotInRow;
            }
            else
            {
                table.TextInRow = Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvTextInRowOption.Unspecified;
            }

            ovClass.Table = table;
            return ovClass;
        }

        /// <summary>
        /// Builds a new MySQL override class named featClassName with a table named after
        /// TableName. It copies database, primary key name, data directory and index directory,
        /// then translates the storage engine. No owner is set, because the MySQL settings carry
        /// none.
        /// </summary>
        public static OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvClassDefinition CreateClassPhysicalMappingMySql(ClassPhysicalSettings4MySql mySqlUISetting, string featClassName)
        {
            OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvClassDefinition ovClass = new OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvClassDefinition();
            ovClass.Name = featClassName;
            switch (mySqlUISetting.TableType)
            {
                case ClassPhysicalSettings.TableMappingType.BaseTable:
                    ovClass.TableMapping = OvTableMappingType.Standard;
                    break;
                case ClassPhysicalSettings.TableMappingType.ConcreteTable:
                    ovClass.TableMapping = OvTableMappingType.ConcreteTable;
                    break;
                default:
                    ovClass.TableMapping = OvTableMappingType.ConcreteTable;
                    break;
            }

            OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvTable table = new OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvTable(mySqlUISetting.TableName);
            table.Database = mySqlUISetting.DataBase;
            table.PKeyName = mySqlUISetting.PrimaryKeyName;
            table.DataDirectory = mySqlUISetting.DataDirectory;
            table.IndexDirectory = mySqlUISetting.IndexDirectory;

            // BDB becomes Set_BDB and Federated becomes FEDERATED. The other listed values map to
            // the engine of the same name, and a UI value this chain does not list falls through
            // to Unknown.
            if (mySqlUISetting.StorageEngine == ClassPhysicalSettings4MySql.StorageEngineType.Unknown)
            {
                table.StorageEngine = OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvStorageEngineType.Unknown;
            }
            else if (mySqlUISetting.StorageEngine == ClassPhysicalSettings4MySql.StorageEngineType.Archive)
            {
                table.StorageEngine = OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvStorageEngineType.Archive;
            }
            else if (mySqlUISetting.StorageEngine == ClassPhysicalSettings4MySql.StorageEngineType.BDB)
            {
                table.StorageEngine = OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvStorageEngineType.Set_BDB;
            }
            else if (mySqlUISetting.StorageEngine == ClassPhysicalSettings4MySql.StorageEngineType.Example)
            {
                table.StorageEngine = OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvStorageEngineType.Example;
            }
            else if (mySqlUISetting.StorageEngine == ClassPhysicalSettings4MySql.StorageEngineType.Federated)
            {
                table.StorageEngine = OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvStorageEngineType.FEDERATED;
            }
            else if (mySqlUISetting.StorageEngine == ClassPhysicalSettings4MySql.StorageEngineType.InnoDB)
            {
                table.StorageEngine = OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvStorageEngineType.InnoDB;
            }
            else if (mySqlUISetting.StorageEngine == ClassPhysicalSettings4MySql.StorageEngineType.ISAM)
            {
                table.StorageEngine = OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvStorageEngineType.ISAM;
            }
            else if (mySqlUISetting.StorageEngine == ClassPhysicalSettings4MySql.StorageEngineType.Memory)
            {
                table.StorageEngine = OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvStorageEngineType.Memory;
            }
            else if (mySqlUISetting.StorageEngine == ClassPhysicalSettings4MySql.StorageEngineType.Merge)
            {
                table.StorageEngine = OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvStorageEngineType.Merge;
            }
            else if (mySqlUISetting.StorageEngine == ClassPhysicalSettings4MySql.StorageEngineType.MyISAM)
            {
                table.StorageEngine = OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvStorageEngineType.MyISAM;
            }
            else if (mySqlUISetting.StorageEngine == ClassPhysicalSettings4MySql.StorageEngineType.NDB_Clustered)
            {
                table.StorageEngine = OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvStorageEngineType.NDB_Clustered;
            }
            else
            {
                table.StorageEngine = OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvStorageEngineType.Unknown;
            }

            ovClass.Table = table;
            return ovClass;
        }

        /// <summary>
        /// Builds an Oracle override property named propName from the settings. It returns null
        /// when the settings are null. It also returns null when PropertyType is not data, object
        /// or geometric, because oraProp then keeps its initial null.
        /// </summary>
        public static Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.IOvPropertyDefinition CreatePropertyPhysicalMappingOracle(PropertyPhysicalSettings4Oracle propSetting, string propName)
        {
            // The null test is made on the settings viewed as the base type
            // PropertyPhysicalSettings, so the comparison uses that type rather than the
            // Oracle-specific one.
            if ((PropertyPhysicalSettings)propSetting == null)
            {
                return null;
            }

            Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.IOvPropertyDefinition oraProp = null;
            if (propSetting.PropertyType == OSGeo.FDO.Schema.PropertyType.PropertyType_DataProperty)
            {
                // A data property over a column named ColumnName. For example, propName "Height"
                // with ColumnName "HGT" yields a data property Height mapped to column HGT.
                Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvDataPropertyDefinition dataDef = new Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvDataPropertyDefinition(propName);
                dataDef.Column = new Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvColumn(propSetting.ColumnName);

                oraProp = dataDef;
            }
            else if (propSetting.PropertyType == OSGeo.FDO.Schema.PropertyType.PropertyType_ObjectProperty)
            {
                Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvObjectPropertyDefinition objectDef = new Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvObjectPropertyDefinition(propName);
                // Object properties always get a single mapping whose Name and Prefix both equal
                // ColumnName. A concrete mapping is never created here, so reading the property
                // back goes through the Prefix branch of the reader.
                Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvPropertyMappingSingle mapDef = new Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvPropertyMappingSingle();
                mapDef.Name = propSetting.ColumnName;
                mapDef.Prefix = propSetting.ColumnName;
                objectDef.MappingDefinition = mapDef;

                oraProp = objectDef;
            }
            else if (propSetting.PropertyType == OSGeo.FDO.Schema.PropertyType.PropertyType_GeometricProperty)
            {
                // Geometric properties get only a geometric column named ColumnName. The Oracle
                // settings carry no column or content type to apply.
                Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvGeometricPropertyDefinition geoDef = new Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvGeometricPropertyDefinition(propName);
                geoDef.Column = new Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvGeometricColumn(propSetting.ColumnName);

                oraProp = geoDef;
            }
            return oraProp;
        }

        /// <summary>
        /// Builds a SQL Server override property named propName. It returns null for null settings
        /// or for a PropertyType other than data, object or geometric. Geometric properties also
        /// receive translated column and content types.
        /// </summary>
        public static Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.IOvPropertyDefinition CreatePropertyPhysicalMappingSqlServer(PropertyPhysicalSettings4SqlServer propSetting, string propName)
        {
            if ((PropertyPhysicalSettings)propSetting == null)
            {
                return null;
            }

            Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.IOvPropertyDefinition sqlServerProp = null;
            if (propSetting.PropertyType == OSGeo.FDO.Schema.PropertyType.PropertyType_DataProperty)
            {
                Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvDataPropertyDefinition dataDef = new Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvDataPropertyDefinition(propName);
                dataDef.Column = new Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvColumn(propSetting.ColumnName);

                sqlServerProp = dataDef;
            }
            else if (propSetting.PropertyType == OSGeo.FDO.Schema.PropertyType.PropertyType_ObjectProperty)
            {
                // Same single-mapping construction as the Oracle builder, with ColumnName stored
                // as both Name and Prefix.
                Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvObjectPropertyDefinition objectDef = new Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvObjectPropertyDefinition(propName);
                Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvPropertyMappingSingle mapDef = new Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvPropertyMappingSingle();
                mapDef.Name = propSetting.ColumnName;
                mapDef.Prefix = propSetting.ColumnName;
                objectDef.MappingDefinition = mapDef;

                sqlServerProp = objectDef;
            }
            else if (propSetting.PropertyType == OSGeo.FDO.Schema.PropertyType.PropertyType_GeometricProperty)
            {
                Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvGeometricPropertyDefinition geoDef = new Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvGeometricPropertyDefinition(propName);
                // The UI column type maps to the same-named override value: BLOB, Built_In, CLOB
                // or String. Any other value, including ColumnTypeType.Default, becomes
                // OvGeometricColumnType.Default.
                if (propSetting.ColumnType == ColumnTypeType.BLOB)
                {
                    geoDef.GeometricColumnType = OvGeometricColumnType.BLOB;
                }
                else if (propSetting.ColumnType == ColumnTypeType.Built_In)
                {
                    geoDef.GeometricColumnType = OvGeometricColumnType.Built_In;
                }
                else if (propSetting.ColumnType == ColumnTypeType.CLOB)
                {
                    geoDef.GeometricColumnType = OvGeometricColumnType.CLOB;
                }
                else if (propSetting.ColumnType == ColumnTypeType.String)
                {
                    geoDef.GeometricColumnType = OvGeometricColumnType.String;
                }
                else
                {
                    geoDef.GeometricColumnType = OvGeometricColumnType.Default;
                }
                // The UI content type maps to the same-named override value: AGF, AGF_Text,
                // Built_In, WKB or WKT. Anything else becomes OvGeometricContentType.Default.
                if (propSetting.ContentType == ContentTypeType.AGF)
                {
                    geoDef.GeometricContentType = OvGeometricContentType.AGF;
                }
                else if (propSetting.ContentType == ContentTypeType.AGF_Text)
                {
                    geoDef.GeometricContentType = OvGeometricContentType.AGF_Text;
                }
                else if (propSetting.ContentType == ContentTypeType.Built_In)
                {
                    geoDef.GeometricContentType = OvGeometricContentType.Built_In;
                }
                else if (propSetting.ContentType == ContentTypeType.WKB)
                {
                    geoDef.GeometricContentType = OvGeometricContentType.WKB;
                }
                else if (propSetting.ContentType == ContentTypeType.WKT)
                {
                    geoDef.GeometricContentType = OvGeometricContentType.WKT;
                }
                else
                {
                    geoDef.GeometricContentType = OvGeometricContentType.Default;
                }
                // The geometric column is created from ColumnName after both type properties are
                // set. These assignments touch separate properties of geoDef.
                geoDef.Column = new Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvGeometricColumn(propSetting.ColumnName);

                sqlServerProp = geoDef;
            }
            return sqlServerProp;
        }

        /// <summary>
        /// Builds a MySQL override property named propName with the same branches and fallbacks as
        /// the SQL Server builder. It returns null for null settings or an unrecognised
        /// PropertyType.
        /// </summary>
        public static OSGeo.FDO.Providers.Rdbms.Override.MySQL.IOvPropertyDefinition CreatePropertyPhysicalMappingMySql(PropertyPhysicalSettings4MySql propSetting, string propName)
        {
            if ((PropertyPhysicalSettings)propSetting == null)
            {
                return null;
            }

            OSGeo.FDO.Providers.Rdbms.Override.MySQL.IOvPropertyDefinition mySqlProp = null;
            if (propSetting.PropertyType == OSGeo.FDO.Schema.PropertyType.PropertyType_DataProperty)
            {
                OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvDataPropertyDefinition dataDef = new OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvDataPropertyDefinition(propName);
                dataDef.Column = new OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvColumn(propSetting.ColumnName);

                mySqlProp = dataDef;
            }
            else if (propSetting.PropertyType == OSGeo.FDO.Schema.PropertyType.PropertyType_ObjectProperty)
            {
                // The object property again gets a single mapping with ColumnName in both Name and
                // Prefix.
                OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvObjectPropertyDefinition objectDef = new OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvObjectPropertyDefinition(propName);
                OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvPropertyMappingSingle mapDef = new OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvPropertyMappingSingle();
                mapDef.Name = propSetting.ColumnName;
                mapDef.Prefix = propSetting.ColumnName;
                objectDef.MappingDefinition = mapDef;

                mySqlProp = objectDef;
            }
            else if (propSetting.PropertyType == OSGeo.FDO.Schema.PropertyType.PropertyType_GeometricProperty)
            {
                OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvGeometricPropertyDefinition geoDef = new OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvGeometricPropertyDefinition(propName);
                // Here the column is set before the type chains, whereas the SQL Server builder
                // sets it after them. Each assignment targets a separate property of geoDef.
                geoDef.Column = new OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvGeometricColumn(propSetting.ColumnName);
                // Unlisted UI column types, including Default, become
                // OvGeometricColumnType.Default.
                if (propSetting.ColumnType == ColumnTypeType.BLOB)
                {
                    geoDef.GeometricColumnType = OvGeometricColumnType.BLOB;
                }
                else if (propSetting.ColumnType == ColumnTypeType.Built_In)
                {
                    geoDef.GeometricColumnType = OvGeometricColumnType.Built_In;
                }
                else if (propSetting.ColumnType == ColumnTypeType.CLOB)
                {
                    geoDef.GeometricColumnType = OvGeometricColumnType.CLOB;
                }
                else if (propSetting.ColumnType == ColumnTypeType.String)
                {
                    geoDef.GeometricColumnType = OvGeometricColumnType.String;
                }
                else
                {
                    geoDef.GeometricColumnType = OvGeometricColumnType.Default;
                }

                // Unlisted UI content types, including Default, become
                // OvGeometricContentType.Default.
                if (propSetting.ContentType == ContentTypeType.AGF)
                {
                    geoDef.GeometricContentType = OvGeometricContentType.AGF;
                }
                else if (propSetting.ContentType == ContentTypeType.AGF_Text)
                {
                    geoDef.GeometricContentType = OvGeometricContentType.AGF_Text;
                }
                else if (propSetting.ContentType == ContentTypeType.Built_In)
                {
                    geoDef.GeometricContentType = OvGeometricContentType.Built_In;
                }
                else if (propSetting.ContentType == ContentTypeType.WKB)
                {
                    geoDef.GeometricContentType = OvGeometricContentType.WKB;
                }
                else if (propSetting.ContentType == ContentTypeType.WKT)
                {
                    geoDef.GeometricContentType = OvGeometricContentType.WKT;
                }
                else
                {
                    geoDef.GeometricContentType = OvGeometricContentType.Default;
                }

                mySqlProp = geoDef;
            }
            return mySqlProp;
        }
        #endregion
    }
}
