/*
 * Converts between provider-specific physical mapping override objects and the editor's settings
 * objects for classes and properties. Each of the four static methods tests its argument's runtime
 * type against Oracle, SQL Server and MySQL, in that order, and hands the cast value to the
 * matching PhysicalMappingUIImp method. The Get methods produce a settings object and the Create
 * methods produce an override object. A null argument, or one of none of those three types, yields
 * null.
 */
using OSGeo.FDO;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Common.Xml;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Schema.Mapping;
using OSGeo.FDO.Providers.Rdbms.Override;

using System.Windows.Forms;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class PhysicalMappingUI
    {
        /// <summary>
        /// Creates an empty Oracle, SQL Server or MySQL settings object to match the override's
        /// type, then lets PhysicalMappingUIImp fill it through a ref parameter; for example, an
        /// SQL Server class override yields a filled ClassPhysicalSettings4SqlServer.
        /// </summary>
        public static ClassPhysicalSettings GetClassPhysicalMappingSetting(OvClassDefinition ovClassDefinition)
        {
            if (ovClassDefinition == null)
            {
                return null;
            }

            // Stays null if no branch below matches, so an override from another provider returns
            // null rather than throwing.
            ClassPhysicalSettings settings = null;
            // use to dispatch the calling within PhysicalMappingUIImp class;
            if (ovClassDefinition is Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvClassDefinition)
            {
                ClassPhysicalSettings4Oracle setting = new ClassPhysicalSettings4Oracle();
                Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvClassDefinition ovOracleClassDef = (Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvClassDefinition)ovClassDefinition;
                // The setting is passed by ref, so the method may fill or replace it, and whatever
                // it holds afterwards is returned.
                PhysicalMappingUIImp.GetClassPhysicalMappingSettingOracle(ovOracleClassDef, ref setting);
                settings = setting;
            }
            else if (ovClassDefinition is Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvClassDefinition)
            {
                ClassPhysicalSettings4SqlServer setting = new ClassPhysicalSettings4SqlServer();
                Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvClassDefinition ovSqlServerClassDef = (Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvClassDefinition)ovClassDefinition;
                PhysicalMappingUIImp.GetClassPhysicalMappingSettingSqlServer(ovSqlServerClassDef, ref setting);
                settings = setting;
            }
			else if (ovClassDefinition is OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvClassDefinition)
            {
                ClassPhysicalSettings4MySql setting = new ClassPhysicalSettings4MySql();
                OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvClassDefinition ovMySqlClassDef = (OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvClassDefinition)ovClassDefinition;
                PhysicalMappingUIImp.GetClassPhysicalMappingSettingMySql(ovMySqlClassDef, ref setting);
                settings = setting;
            }
            // Returned as the base ClassPhysicalSettings type; CreateClassPhysicalMapping tests
            // this subtype to route it back to the same provider.
            return settings;
        }

        /// <summary>
        /// Reverses GetClassPhysicalMappingSetting: the settings subtype picks the provider, and
        /// featClassName is handed on to the provider-specific builder.
        /// </summary>
        public static OvClassDefinition CreateClassPhysicalMapping(ClassPhysicalSettings classPhysicalSetting, string featClassName)
        {
            if (classPhysicalSetting == null)
            {
                return null;
            }

            // Stays null for a settings object that is none of the three provider subtypes.
            OvClassDefinition ovClassDef = null;
            // this code is used for dispatching the real calling within PhysicalMappingUIImp;
            if (classPhysicalSetting is ClassPhysicalSettings4Oracle)
            {
                ClassPhysicalSettings4Oracle setting = (ClassPhysicalSettings4Oracle)classPhysicalSetting;
                // featClassName is passed to the builder unchanged; this class applies no check to
                // it.
                ovClassDef = PhysicalMappingUIImp.CreateClassPhysicalMappingOracle(setting, featClassName);
            }
            else if (classPhysicalSetting is ClassPhysicalSettings4SqlServer)
            {
                ClassPhysicalSettings4SqlServer setting = (ClassPhysicalSettings4SqlServer)classPhysicalSetting;
                ovClassDef = PhysicalMappingUIImp.CreateClassPhysicalMappingSqlServer(setting, featClassName);
            }
            else if (classPhysicalSetting is ClassPhysicalSettings4MySql)
            {
                ClassPhysicalSettings4MySql setting = (ClassPhysicalSettings4MySql)classPhysicalSetting;
                ovClassDef = PhysicalMappingUIImp.CreateClassPhysicalMappingMySql(setting, featClassName);
            }
            return ovClassDef;
        }

        /// <summary>
        /// Uses the same dispatch as for classes, but on the property override interfaces. The
        /// first interface, in Oracle, SQL Server, MySQL order, that the object implements decides
        /// the branch.
        /// </summary>
        public static PropertyPhysicalSettings GetPropertyPhysicalMappingSetting(IOvPropertyDefinition iovPropDefinition)
        {
            if (iovPropDefinition == null)
            {
                return null;
            }

            PropertyPhysicalSettings propSetting = null;
            if (iovPropDefinition is Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.IOvPropertyDefinition)
            {
                PropertyPhysicalSettings4Oracle setting = new PropertyPhysicalSettings4Oracle();
                Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.IOvPropertyDefinition ovProp = (Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.IOvPropertyDefinition)iovPropDefinition;
                // As with classes, the fresh settings object is filled through the ref parameter
                // before it is returned as the base type.
                PhysicalMappingUIImp.GetPropertyPhysicalMappingSettingOracle(ovProp, ref setting);
                propSetting = setting;
            }
            else if (iovPropDefinition is Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.IOvPropertyDefinition)
            {
                PropertyPhysicalSettings4SqlServer setting = new PropertyPhysicalSettings4SqlServer();
                Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.IOvPropertyDefinition ovProp = (Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.IOvPropertyDefinition)iovPropDefinition;
                PhysicalMappingUIImp.GetPropertyPhysicalMappingSettingSqlServer(ovProp, ref setting);
                propSetting = setting;
            }
            else if (iovPropDefinition is OSGeo.FDO.Providers.Rdbms.Override.MySQL.IOvPropertyDefinition)
            {
                PropertyPhysicalSettings4MySql setting = new PropertyPhysicalSettings4MySql();
                OSGeo.FDO.Providers.Rdbms.Override.MySQL.IOvPropertyDefinition ovProp = (OSGeo.FDO.Providers.Rdbms.Override.MySQL.IOvPropertyDefinition)iovPropDefinition;
                PhysicalMappingUIImp.GetPropertyPhysicalMappingSettingMySql(ovProp, ref setting);
                propSetting = setting;
            }

            return propSetting;
        }

        /// <summary>
        /// Builds a provider-specific property override from the settings subtype and the property
        /// name; a null or unrecognised settings object gives null.
        /// </summary>
        public static IOvPropertyDefinition CreatePropertyPhysicalMapping(PropertyPhysicalSettings propSetting, string propName)
        {
            if (propSetting == null)
            {
                return null;
            }

            IOvPropertyDefinition ovProp = null;
            // this code is used to fulfill dispatching within PhysicalMappingUIImp;
            if (propSetting is PropertyPhysicalSettings4Oracle)
            {
                PropertyPhysicalSettings4Oracle setting = (PropertyPhysicalSettings4Oracle)propSetting;
                // propName passes straight to the provider builder, whose result is what this
                // method returns.
                ovProp = PhysicalMappingUIImp.CreatePropertyPhysicalMappingOracle(setting, propName);
            }
            else if (propSetting is PropertyPhysicalSettings4SqlServer)
            {
                PropertyPhysicalSettings4SqlServer setting = (PropertyPhysicalSettings4SqlServer)propSetting;
                ovProp = PhysicalMappingUIImp.CreatePropertyPhysicalMappingSqlServer(setting, propName);
            }
            else if (propSetting is PropertyPhysicalSettings4MySql)
            {
                PropertyPhysicalSettings4MySql setting = (PropertyPhysicalSettings4MySql)propSetting;
                ovProp = PhysicalMappingUIImp.CreatePropertyPhysicalMappingMySql(setting, propName);
            }
            // Callers must handle null here, since neither an unmatched type nor a null input
            // raises an error.
            return ovProp;
        }
    }

}
