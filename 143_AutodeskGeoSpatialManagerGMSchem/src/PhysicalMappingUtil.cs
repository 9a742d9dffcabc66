/*
 * Finds existing physical mapping overrides by name for the RDBMS providers the editor handles.
 * GetOvPhysicalMapping picks a schema's generic mapping from an FDO collection and wraps it in the
 * override type for the current provider. GetOvClassDefintion then looks up a class in such a
 * mapping, and GetOvPropertyDefinition looks up a property in such a class. Each step returns null
 * on null or empty input, on an unhandled type and when the lookup raises an FDO exception, so
 * callers can chain them and test only the final result.
 */
using System;
using OSGeo.FDO.Common;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Expression;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class PhysicalMappingUtil
    {
        /// <summary>
        /// Returns null for a null or empty collection, when no mapping matches the provider and
        /// schema name, or when ProviderType is none of Oracle, SQL Server, MySQL and
        /// SQLServerSpatial.
        /// </summary>
        public static OSGeo.FDO.Providers.Rdbms.Override.OvPhysicalSchemaMapping GetOvPhysicalMapping(PhysicalSchemaMappingCollection physicalMappings, string providerName, string schemaName)
        {
            if (physicalMappings == null || physicalMappings.Count == 0)
            {
                // No physical mappings
                return null;
            }

            OSGeo.FDO.Providers.Rdbms.Override.OvPhysicalSchemaMapping ovPhysicalSchemaMapping = null;
            // The generic mapping is looked up first; without one there is nothing to wrap.
            PhysicalSchemaMapping physicalMapping = PhysicalMappingUtil.GetPhysicalMapping(physicalMappings, providerName, schemaName);
            if (physicalMapping != null)
            {
                // The wrapper type follows the editor's current ProviderType, not the type of the
                // mapping found. Each wrapper is built from the generic mapping with false as its
                // second argument.
                if (SchemaEditorForm.ProviderType == SchemaEditorForm.FdoProviderType.Oracle)
                {
                    // Oracle
                    ovPhysicalSchemaMapping = new Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvPhysicalSchemaMapping(physicalMapping, false);                
                }
                else if (SchemaEditorForm.FdoProviderType.SqlServer == SchemaEditorForm.ProviderType)
                {
                    // SQLServer
                    ovPhysicalSchemaMapping = new Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvPhysicalSchemaMapping(physicalMapping, false);
                }
                else if (SchemaEditorForm.FdoProviderType.MySql == SchemaEditorForm.ProviderType)
                {
                    //MySql
                    ovPhysicalSchemaMapping = new OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvPhysicalSchemaMapping(physicalMapping, false);
                }
                else if (SchemaEditorForm.FdoProviderType.SQLServerSpatial == SchemaEditorForm.ProviderType)
                {
                    // SQLServerSpatial
                    ovPhysicalSchemaMapping = new OSGeo.FDO.Providers.Rdbms.Override.SQLServerSpatial.OvPhysicalSchemaMapping(physicalMapping, false);
                }
            }
            return ovPhysicalSchemaMapping;
        }

        /// <summary>
        /// Handles the same four mapping types as GetOvPhysicalMapping; any other mapping returns
        /// null.
        /// </summary>
        public static OSGeo.FDO.Providers.Rdbms.Override.OvClassDefinition GetOvClassDefintion( OSGeo.FDO.Providers.Rdbms.Override.OvPhysicalSchemaMapping physicalMapping, String featureClassName)
        {
            // Checks Classes as well as the mapping itself, so an override with no classes yields
            // null without any lookup.
            if (physicalMapping == null || physicalMapping.Classes == null || physicalMapping.Classes.Count == 0)
            {
                // No classes in current schema
                return null;
            }

            OSGeo.FDO.Providers.Rdbms.Override.OvClassDefinition ovClassDef = null;
            // Any OSGeo.FDO.Common.Exception raised during the lookup is swallowed, leaving null
            // as the result.
            try
            {
                // Types are tested in order and the first match wins; the class is then fetched
                // through the collection's string indexer.
                if( physicalMapping as Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvPhysicalSchemaMapping != null )
                {
                    Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvPhysicalSchemaMapping ovPhysicalSchemaMappingOracle = ( Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvPhysicalSchemaMapping )physicalMapping;
                    ovClassDef = ovPhysicalSchemaMappingOracle.Classes[featureClassName];    
                }
                else if (physicalMapping as Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvPhysicalSchemaMapping != null )
                {
                    Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvPhysicalSchemaMapping ovPhysicalSchemaMappingSQLServer = ( Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvPhysicalSchemaMapping )physicalMapping;
                    ovClassDef = ovPhysicalSchemaMappingSQLServer.Classes[featureClassName];    
                }
                else if ( physicalMapping as OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvPhysicalSchemaMapping != null )
                {
                    OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvPhysicalSchemaMapping ovPhysicalSchemaMappingMySql = ( OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvPhysicalSchemaMapping )physicalMapping;
                    ovClassDef = ovPhysicalSchemaMappingMySql.Classes[featureClassName];
                }
                else if ( physicalMapping as OSGeo.FDO.Providers.Rdbms.Override.SQLServerSpatial.OvPhysicalSchemaMapping != null )
                {
                    OSGeo.FDO.Providers.Rdbms.Override.SQLServerSpatial.OvPhysicalSchemaMapping ovPhysicalSchemaMappingSQLServerSpatial = ( OSGeo.FDO.Providers.Rdbms.Override.SQLServerSpatial.OvPhysicalSchemaMapping )physicalMapping;
                    ovClassDef = ovPhysicalSchemaMappingSQLServerSpatial.Classes[featureClassName];
                }
            }
            catch (OSGeo.FDO.Common.Exception)
            {
                // Precaution: something was wrong
            }
            return ovClassDef;
        }

        /// <summary>
        /// Works like GetOvClassDefintion one level down, but only for Oracle, SQL Server and MySQL
        /// class overrides; a SQLServerSpatial or other class override returns null.
        /// </summary>
        public static OSGeo.FDO.Providers.Rdbms.Override.IOvPropertyDefinition GetOvPropertyDefinition(OSGeo.FDO.Providers.Rdbms.Override.OvClassDefinition ovClassDef, String propertyName)
        {
            if (ovClassDef == null || ovClassDef.Properties == null || ovClassDef.Properties.Count == 0)
            {
                // No properties in current class
                return null;
            }

            OSGeo.FDO.Providers.Rdbms.Override.IOvPropertyDefinition ovPropertyDef = null;
            // FDO exceptions raised by the property lookup are swallowed, so a failed lookup also
            // returns null.
            try
            {
                if( ovClassDef as  Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvClassDefinition != null )
                {
                    Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvClassDefinition ovClassDefOracle = ( Autodesk.Gis.Fdo.Providers.Rdbms.Override.Oracle.OvClassDefinition )ovClassDef;
                    ovPropertyDef = ovClassDefOracle.Properties[propertyName];        
                }
                else if ( ovClassDef as Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvClassDefinition != null )
                {
                    Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvClassDefinition ovClassDefSQLServer = ( Autodesk.Gis.Fdo.Providers.Rdbms.Override.SQLServer.OvClassDefinition )ovClassDef;
                    ovPropertyDef = ovClassDefSQLServer.Properties[propertyName];        
                }
                else if ( ovClassDef as OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvClassDefinition != null )
                {
                    OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvClassDefinition ovClassDefMySql = ( OSGeo.FDO.Providers.Rdbms.Override.MySQL.OvClassDefinition )ovClassDef;
                    ovPropertyDef = ovClassDefMySql.Properties[propertyName];        
                }
            }
            catch (OSGeo.FDO.Common.Exception)
            {
                // Precaution: something was wrong
            }
            return ovPropertyDef;
        }

        /// <summary>
        /// Helper for GetOvPhysicalMapping that finds the generic mapping through GetItem by
        /// provider name and schema name. An FDO exception raised there becomes a null result.
        /// </summary>
        protected static PhysicalSchemaMapping GetPhysicalMapping(PhysicalSchemaMappingCollection physicalMappings, string providerName, string schemaName)
        {
            if (physicalMappings == null || physicalMappings.Count == 0)
            {
                // No physical mappings
                return null;
            }

            PhysicalSchemaMapping physicalMapping = null;
            try
            {
                physicalMapping = physicalMappings.GetItem(providerName, schemaName);
            }
            catch (OSGeo.FDO.Common.Exception)
            {
                // Precaution: something was wrong
            }
            return physicalMapping;
        }
    }

}
