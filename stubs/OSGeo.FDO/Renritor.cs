// Stand-in for the second product's own feature data provider (Autodesk.Renritor) over its document
// database, read-only: on open, the document's feature classes (TB_FEATURECLASS: name, type, table) are
// loaded into the in-memory provider's store as the schema named by DataStore (the document), each
// feature with its row's columns as properties and as its geometry (the property GEOM, as the plot's capture
// filters name it) the table's geometry column GEOM (well-known text), else a point from X and Y; a class is
// also found by its table.
// The database is the file File names (a SQLite connection's document), else the one the site signs in
// to: the Oracle service Service stands in as <OracleServiceDirectory>/<Service>.db, the folder taken
// from the program's configuration file as the product's core takes it.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Data;
using System.IO;
using Mono.Data.Sqlite;
using OSGeo.FDO.Geometry;
using OSGeo.FDO.Schema;

namespace OSGeo.FDO.Connections
{
    public partial class IConnectionImp
    {
        private bool IsRenritor { get { return provider.Name.StartsWith("Autodesk.Renritor", StringComparison.OrdinalIgnoreCase); } }
    }

    internal partial class Store
    {
        /// <summary>The document's classes by their tables (schema:table, any case), as the product's core also finds them.</summary>
        internal readonly Dictionary<string, ClassDefinition> Tables = new Dictionary<string, ClassDefinition>(StringComparer.OrdinalIgnoreCase);

        /// <summary>The document's feature classes and features, read from the database file, else the service's database.</summary>
        public static Store OfDocument(string service, string document, string file)
        {
            string directory = ConfigurationManager.AppSettings["OracleServiceDirectory"];
            if (string.IsNullOrEmpty(file) && (string.IsNullOrEmpty(directory) || string.IsNullOrEmpty(service)))
                throw new Exception("The provider finds a service's database through the setting OracleServiceDirectory and the connection property Service, or a database file through File.");
            if (string.IsNullOrEmpty(file))
                file = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile)), directory, service + ".db");
            var store = new Store(null);
            var schema = new FeatureSchema(document, "");
            store.Schemas.Add(schema);
            var factory = new FgfGeometryFactory();
            using (var connection = new SqliteConnection("Data Source=" + file + ";FailIfMissing=True"))
            {
                connection.Open();
                var classes = new List<string[]>();
                using (IDbCommand command = connection.CreateCommand())
                {
                    command.CommandText = "SELECT NAME, TYPE, TABLE_NAME FROM TB_FEATURECLASS ORDER BY ID";
                    using (IDataReader reader = command.ExecuteReader())
                        while (reader.Read())
                            classes.Add(new[] { reader.GetString(0), reader.GetString(1), reader.GetString(2) });
                }
                foreach (string[] c in classes)
                {
                    int kind = Array.IndexOf(new[] { "point", "line", "polygon" }, c[1].Trim().ToLowerInvariant());
                    ClassDefinition cls = kind < 0 ? (ClassDefinition)new Class(c[0], "") : new FeatureClass(c[0], "");
                    schema.Classes.Add(cls);
                    store.Tables[document + ":" + c[2]] = cls;
                    using (IDbCommand command = connection.CreateCommand())
                    {
                        command.CommandText = "SELECT * FROM \"" + c[2].Replace("\"", "\"\"") + "\"";
                        using (IDataReader reader = command.ExecuteReader())
                        {
                            var types = new DataType[reader.FieldCount];
                            int geom = -1;
                            for (int i = 0; i < reader.FieldCount; i++)
                            {
                                Type t = reader.GetFieldType(i);
                                types[i] = t == typeof(long) || t == typeof(int) ? DataType.DataType_Int64 : t == typeof(double) || t == typeof(float) ? DataType.DataType_Double : DataType.DataType_String;
                                if (cls is FeatureClass && string.Equals(reader.GetName(i), "GEOM", StringComparison.OrdinalIgnoreCase))
                                {
                                    geom = i;
                                    continue;
                                }
                                var property = new DataPropertyDefinition(reader.GetName(i), "") { DataType = types[i] };
                                cls.Properties.Add(property);
                                if (string.Equals(property.Name, "ID", StringComparison.OrdinalIgnoreCase))
                                    cls.IdentityProperties.Add(property);
                            }
                            if (cls is FeatureClass feature)
                            {
                                feature.GeometryProperty = new GeometricPropertyDefinition("GEOM", "") { GeometryTypes = 1 << kind };
                                cls.Properties.Add(feature.GeometryProperty);
                            }
                            while (reader.Read())
                            {
                                var row = new Dictionary<string, object>();
                                for (int i = 0; i < reader.FieldCount; i++)
                                    if (i != geom)
                                        row[reader.GetName(i)] = reader.IsDBNull(i) ? null : reader.GetFieldType(i) == typeof(float) ? Real(reader, i) : ToType(types[i], reader.GetValue(i));
                                // The text as stored, whatever the column's declared type (POINT reads as an integer).
                                if (cls is FeatureClass && geom >= 0 && !reader.IsDBNull(geom))
                                    row["GEOM"] = factory.GetFgf(factory.CreateGeometry(reader.GetString(geom)));
                                else if (cls is FeatureClass && row.TryGetValue("X", out object x) && row.TryGetValue("Y", out object y) && x != null && y != null)
                                    row["GEOM"] = factory.GetFgf(factory.CreatePoint(factory.CreatePositionXY(Convert.ToDouble(x), Convert.ToDouble(y))));
                                store.RowsOf(cls).Add(row);
                            }
                        }
                    }
                }
            }
            return store;
        }

        /// <summary>A REAL column's value as the row holds it: the 8-byte float SQLite keeps (its provider reads a single-precision one), else the text of a value that is no number.</summary>
        private static object Real(IDataRecord reader, int i)
        {
            try
            {
                return reader.GetDouble(i);
            }
            catch (InvalidCastException)
            {
                return reader.GetString(i);
            }
        }
    }
}
