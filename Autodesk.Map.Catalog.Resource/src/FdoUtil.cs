// Autodesk.Map.Catalog.Resource: the map add-on's catalog resource core (a data store's structure read through its FDO
// connection), for its callers in 060.
using System;
using System.Collections.Generic;
using Autodesk.Map.Metadata;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.Feature;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Schema;

namespace Autodesk.Map.Catalog.Resource
{
    /// <summary>The kinds of geometry a class or data store holds, as bits.</summary>
    [Flags]
    public enum FdoGeometryType
    {
        FdoGeometryType_None = 0, FdoGeometryType_Point = 1, FdoGeometryType_Line = 2, FdoGeometryType_Region = 4
    }

    /// <summary>
    /// A data store's schemas, classes, geometry kinds and row counts. The connection is given by its handle (the address
    /// the map program hands its connections by) and is neither opened nor closed here.
    /// </summary>
    public static class FdoUtil
    {
        static IConnection Connection(IntPtr conn) { return new IConnectionImp(conn, false); }

        static FeatureSchemaCollection Schemas(IConnection connection)
        {
            return ((IDescribeSchema)connection.CreateCommand(CommandType.CommandType_DescribeSchema)).Execute();
        }

        static ClassDefinition FindClass(IConnection connection, string schemaName, string className)
        {
            foreach (FeatureSchema schema in Schemas(connection))
                if (schema.Name == schemaName)
                    foreach (ClassDefinition c in schema.Classes)
                        if (c.Name == className) return c;
            return null;
        }

        static int GeometryType(ClassDefinition c)
        {
            int result = 0;
            if (c == null) return result;
            foreach (PropertyDefinition p in c.Properties)
            {
                GeometricPropertyDefinition g = p as GeometricPropertyDefinition;
                if (g == null) continue;
                if ((g.GeometryTypes & (int)GeometricType.GeometricType_Point) != 0) result |= (int)FdoGeometryType.FdoGeometryType_Point;
                if ((g.GeometryTypes & (int)GeometricType.GeometricType_Curve) != 0) result |= (int)FdoGeometryType.FdoGeometryType_Line;
                if ((g.GeometryTypes & (int)GeometricType.GeometricType_Surface) != 0) result |= (int)FdoGeometryType.FdoGeometryType_Region;
            }
            return result;
        }

        /// <summary>The schema names with their class names.</summary>
        public static Dictionary<string, List<string>> GetStructure(IntPtr conn)
        {
            Dictionary<string, List<string>> result = new Dictionary<string, List<string>>();
            foreach (FeatureSchema schema in Schemas(Connection(conn)))
            {
                List<string> classes = new List<string>();
                foreach (ClassDefinition c in schema.Classes) classes.Add(c.Name);
                result[schema.Name] = classes;
            }
            return result;
        }

        /// <summary>The geometry kinds (FdoGeometryType bits) of every class of the data store.</summary>
        public static int GetGeometryType(IntPtr conn)
        {
            int result = 0;
            foreach (FeatureSchema schema in Schemas(Connection(conn)))
                foreach (ClassDefinition c in schema.Classes) result |= GeometryType(c);
            return result;
        }

        /// <summary>The geometry kinds (FdoGeometryType bits) of one class.</summary>
        public static int GetGeometryType(IntPtr conn, string schemaName, string featureClassName)
        {
            return GeometryType(FindClass(Connection(conn), schemaName, featureClassName));
        }

        /// <summary>The number of features of one class.</summary>
        public static int GetFeatureClassRowCount(IntPtr conn, string schemaName, string featureClassName)
        {
            ISelect select = (ISelect)Connection(conn).CreateCommand(CommandType.CommandType_Select);
            select.SetFeatureClassName(schemaName + ":" + featureClassName);
            int count = 0;
            using (IFeatureReader reader = select.Execute())
                while (reader.ReadNext()) count++;
            return count;
        }

        /// <summary>The FGDC detailed description of one class: the class as entity type, its properties as attributes.</summary>
        public static detailedType GetEntityFromFeatureClass(IntPtr conn, string schemaName, string featureClassName)
        {
            ClassDefinition c = FindClass(Connection(conn), schemaName, featureClassName);
            detailedType detailed = new detailedType();
            detailed.enttyp = new enttypType { enttypl = featureClassName, enttypd = c == null ? null : c.Description, enttypds = schemaName };
            List<attrType> attributes = new List<attrType>();
            if (c != null)
                foreach (PropertyDefinition p in c.Properties)
                    attributes.Add(new attrType { attrlabl = p.Name, attrdef = p.Description, attrdefs = schemaName });
            detailed.attr = attributes.ToArray();
            return detailed;
        }
    }
}
