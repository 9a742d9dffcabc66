using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace Renritor.Data
{
    /// <summary>The feature classes of a data connection (TB_FEATURECLASS) by id; an unknown id gives null.</summary>
    public class FeatureClassCollection : List<FeatureClass>
    {
        public FeatureClass this[long id]
        {
            get { return Find(c => c.ID == id); }
        }
    }

    public partial class TBConnection
    {
        private FeatureClassCollection featureClasses;

        /// <summary>The feature classes of the connection's database, read once.</summary>
        public FeatureClassCollection FeatureClasses
        {
            get
            {
                if (featureClasses == null)
                {
                    featureClasses = new FeatureClassCollection();
                    using (IDbCommand command = TBSysConnection.CreateCommand("SELECT ID, NAME, TYPE, TABLE_NAME FROM TB_FEATURECLASS ORDER BY ID"))
                    using (IDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                            featureClasses.Add(new FeatureClass(this, reader.GetString(1), FeatureClass.GetFeatureClassType(reader.GetString(2)))
                            {
                                ID = reader.GetInt64(0),
                                TableName = reader.GetString(3)
                            });
                    }
                }
                return featureClasses;
            }
        }
    }

    /// <summary>
    /// Features of a connection by their FIDs, each with the id of its class (TID): the first class
    /// whose table holds the FID.
    /// </summary>
    public class FeatureList
    {
        private List<KeyValuePair<long, long>> items = new List<KeyValuePair<long, long>>();

        public FeatureList(TBConnection connection, long[] fids, bool loadGeometry)
        {
            Connection = connection;
            foreach (long fid in fids)
                items.Add(new KeyValuePair<long, long>(ClassOf(fid), fid));
        }

        public TBConnection Connection { get; private set; }

        public long[] FIDs
        {
            get { return items.Select(i => i.Value).ToArray(); }
        }

        /// <summary>The class id of each feature, in the list's order (-1 where no class holds it).</summary>
        public long[] TIDs
        {
            get { return items.Select(i => i.Key).ToArray(); }
        }

        public int Count
        {
            get { return items.Count; }
        }

        /// <summary>Orders the features by class, then FID (descending when told).</summary>
        public void Sort(bool descending)
        {
            items = (descending ? items.OrderByDescending(i => i.Key).ThenByDescending(i => i.Value)
                                : items.OrderBy(i => i.Key).ThenBy(i => i.Value)).ToList();
        }

        private long ClassOf(long fid)
        {
            foreach (FeatureClass featureClass in Connection.FeatureClasses)
            {
                using (IDbCommand command = Connection.TBSysConnection.CreateCommand("SELECT COUNT(*) FROM " + featureClass.TableName + " WHERE ID = @fid", "@fid", fid))
                    if (Convert.ToInt64(command.ExecuteScalar()) > 0)
                        return featureClass.ID;
            }
            return -1;
        }
    }

    /// <summary>The kinds of a table column the product tells apart.</summary>
    public enum DataType
    {
        Unknown,
        Integer,
        Double,
        String,
        Date,
        Geometry
    }

    /// <summary>A column of a table: its name and kind.</summary>
    public class AttributeDefinition
    {
        public AttributeDefinition(string name, DataType type)
        {
            Name = name;
            Type = type;
        }

        public string Name { get; private set; }
        public DataType Type { get; private set; }
    }

    /// <summary>The columns of a table by name (any case; an unknown one gives null) and its primary key.</summary>
    public class Attributes : List<AttributeDefinition>
    {
        public AttributeDefinition PrimaryKey { get; internal set; }

        public AttributeDefinition this[string name]
        {
            get { return Find(a => string.Equals(a.Name, name, StringComparison.OrdinalIgnoreCase)); }
        }
    }

    /// <summary>A table of a connection's database, with its columns as the database declares them.</summary>
    public class DBTable
    {
        public DBTable(TBConnection connection, string name)
        {
            Connection = connection;
            Name = name;
        }

        public TBConnection Connection { get; private set; }
        public string Name { get; private set; }

        public bool Exists()
        {
            using (IDbCommand command = Connection.TBSysConnection.CreateCommand("SELECT COUNT(*) FROM sqlite_master WHERE type IN ('table', 'view') AND upper(name) = upper(@name)", "@name", Name))
                return Convert.ToInt64(command.ExecuteScalar()) > 0;
        }

        /// <summary>The table's columns (SQLite's table_info: a declared type GEOMETRY, BLOB or one naming POINT/LINE/POLYGON is a geometry).</summary>
        public Attributes Attributes
        {
            get
            {
                Attributes attributes = new Attributes();
                using (IDbCommand command = Connection.TBSysConnection.CreateCommand("SELECT name, type, pk FROM pragma_table_info(@name)", "@name", Name))
                using (IDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        AttributeDefinition attribute = new AttributeDefinition(reader.GetString(0), TypeOf(reader.IsDBNull(1) ? string.Empty : reader.GetString(1)));
                        attributes.Add(attribute);
                        if (Convert.ToInt64(reader.GetValue(2)) == 1)
                            attributes.PrimaryKey = attribute;
                    }
                }
                return attributes;
            }
        }

        private static DataType TypeOf(string declared)
        {
            declared = declared.ToUpperInvariant();
            if (declared.Contains("GEOMETRY") || declared.Contains("BLOB") || declared.Contains("POINT") || declared.Contains("LINE") || declared.Contains("POLYGON"))
                return DataType.Geometry;
            if (declared.Contains("INT"))
                return DataType.Integer;
            if (declared.Contains("REAL") || declared.Contains("FLOA") || declared.Contains("DOUB") || declared.Contains("NUM"))
                return DataType.Double;
            if (declared.Contains("DATE") || declared.Contains("TIME"))
                return DataType.Date;
            return DataType.String;
        }
    }
}
