using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace Renritor.Data
{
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

        /// <summary>The most characters the column takes: the declared type's (VARCHAR(80)), else no limit.</summary>
        public int Length { get; internal set; } = int.MaxValue;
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
                        string declared = reader.IsDBNull(1) ? string.Empty : reader.GetString(1);
                        AttributeDefinition attribute = new AttributeDefinition(reader.GetString(0), TypeOf(declared));
                        System.Text.RegularExpressions.Match length = System.Text.RegularExpressions.Regex.Match(declared, @"\(\s*(\d+)");
                        if (length.Success)
                            attribute.Length = int.Parse(length.Groups[1].Value, System.Globalization.CultureInfo.InvariantCulture);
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
