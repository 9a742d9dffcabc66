using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;

namespace Renritor.Data
{
    /// <summary>
    /// The feature classes of a data connection (TB_FEATURECLASS), by name (the class's or its table's, any
    /// case) or by id; which class holds a FID is the first whose table has a row of that ID.
    /// </summary>
    public class FeatureClasses : IEnumerable<FeatureClass>
    {
        private readonly TBConnection connection;
        private readonly List<FeatureClass> classes = new List<FeatureClass>();

        public FeatureClasses(TBConnection connection)
        {
            this.connection = connection;
            using (IDbCommand command = connection.TBSysConnection.CreateCommand("SELECT ID, NAME, TYPE, TABLE_NAME FROM TB_FEATURECLASS ORDER BY ID"))
            using (IDataReader reader = command.ExecuteReader())
            {
                while (reader.Read())
                    classes.Add(new FeatureClass(connection, reader.GetString(1), FeatureClass.GetFeatureClassType(reader.GetString(2)))
                    {
                        ID = reader.GetInt64(0),
                        TableName = reader.GetString(3)
                    });
            }
        }

        /// <summary>The class of the name (any case); null for none.</summary>
        public FeatureClass this[string name]
        {
            get
            {
                return classes.Find(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase)
                    || string.Equals(c.TableName, name, StringComparison.OrdinalIgnoreCase));
            }
        }

        /// <summary>The class of the id; null for none.</summary>
        public FeatureClass this[long id]
        {
            get { return classes.Find(c => c.ID == id); }
        }

        public bool Contains(string name)
        {
            return this[name] != null;
        }

        /// <summary>The first class whose table holds the FID; null where none does.</summary>
        public FeatureClass GetFeatureClassWithFID(long fid)
        {
            foreach (FeatureClass featureClass in classes)
            {
                using (IDbCommand command = connection.TBSysConnection.CreateCommand("SELECT COUNT(*) FROM \"" + featureClass.Table.Replace("\"", "\"\"") + "\" WHERE ID = @fid", "@fid", fid))
                    if (Convert.ToInt64(command.ExecuteScalar()) > 0)
                        return featureClass;
            }
            return null;
        }

        public IEnumerator<FeatureClass> GetEnumerator()
        {
            return classes.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    public partial class FeatureClass
    {
        /// <summary>The table of the class's features: its table name, else its name.</summary>
        internal string Table
        {
            get { return string.IsNullOrEmpty(TableName) ? Name : TableName; }
        }

        /// <summary>The feature of the FID with its columns as attributes (a point where it has X and Y); null where the class has none.</summary>
        public Feature GetFeature(long fid)
        {
            using (IDbCommand command = Connection.TBSysConnection.CreateCommand("SELECT * FROM \"" + Table.Replace("\"", "\"\"") + "\" WHERE ID = @fid", "@fid", fid))
            using (IDataReader reader = command.ExecuteReader())
            {
                if (!reader.Read())
                    return null;
                Feature feature = new Feature(this, fid);
                for (int i = 0; i < reader.FieldCount; i++)
                    feature.Attributes.Add(new Attribute(reader.GetName(i), Attribute.Read(reader, i)));
                Attribute x = feature.Attributes["X"], y = feature.Attributes["Y"];
                if (x != null && y != null && !x.IsDBNull && !y.IsDBNull)
                    feature.Geometry = new Renritor.Graphic.Point(x.ValueDouble, y.ValueDouble);
                return feature;
            }
        }
    }

    /// <summary>
    /// The features of FIDs, each from the class that holds it (FIDs of no class are left out), with the
    /// class id (TID) of each FID (-1 where no class holds it).
    /// </summary>
    public class FeatureList : List<Feature>
    {
        private List<KeyValuePair<long, long>> items = new List<KeyValuePair<long, long>>();

        public FeatureList(TBConnection connection, long[] fids, bool withGeometry)
        {
            Connection = connection;
            foreach (long fid in fids)
            {
                FeatureClass featureClass = connection.FeatureClasses.GetFeatureClassWithFID(fid);
                items.Add(new KeyValuePair<long, long>(featureClass == null ? -1 : featureClass.ID, fid));
                Feature feature = featureClass == null ? null : featureClass.GetFeature(fid);
                if (feature == null)
                    continue;
                if (!withGeometry)
                    feature.Geometry = null;
                Add(feature);
            }
        }

        public TBConnection Connection { get; private set; }

        public long[] FIDs
        {
            get { return items.Select(i => i.Value).ToArray(); }
        }

        /// <summary>The class id of each FID, in the list's order (-1 where no class holds it).</summary>
        public long[] TIDs
        {
            get { return items.Select(i => i.Key).ToArray(); }
        }

        /// <summary>Orders the FIDs by class, then FID (descending when told).</summary>
        public void Sort(bool descending)
        {
            items = (descending ? items.OrderByDescending(i => i.Key).ThenByDescending(i => i.Value)
                                : items.OrderBy(i => i.Key).ThenBy(i => i.Value)).ToList();
        }
    }

    public partial class TBConnection
    {
        private FeatureClasses featureClasses;

        public FeatureClasses FeatureClasses
        {
            get { return featureClasses ?? (featureClasses = new FeatureClasses(this)); }
        }

        /// <summary>The dimensions of the connection's geometry: 2 (X and Y) unless set to 3.</summary>
        public int DefaultDimension { get; set; } = 2;
    }

    public partial class Attribute
    {
        public bool IsDBNull
        {
            get { return Value == null || Value is DBNull; }
        }

        /// <summary>
        /// The value a row holds in a column: SQLite keeps a REAL as an 8-byte float, which its provider reads as a
        /// single-precision one, and a value that is no number (such as '412,30' or '') as its text.
        /// </summary>
        public static object Read(IDataRecord row, int i)
        {
            if (row.GetFieldType(i) != typeof(float) || row.IsDBNull(i))
                return row.GetValue(i);
            try
            {
                return row.GetDouble(i);
            }
            catch (InvalidCastException)
            {
                return row.GetString(i);
            }
        }
    }

    public partial class JobCollection
    {
        /// <summary>The date of the historical state shown instead of the selected job; null when none is.</summary>
        public string HistoricalView { get; set; }
    }
}

namespace Renritor.Data.Sys
{
    public partial class Workspace
    {
        /// <summary>The map server symbol library and the symbol in it the map marks points with (empty: none, the map's own mark).</summary>
        public string WebSymbolLibrary { get; set; } = string.Empty;

        public string WebSymbolName { get; set; } = string.Empty;
    }
}

namespace Renritor.Data.Tools
{
    /// <summary>Single values read from a data connection's database.</summary>
    public class ConnectionTools
    {
        private readonly TBConnection connection;

        public ConnectionTools(TBConnection connection)
        {
            this.connection = connection;
        }

        /// <summary>The first column of the statement's first row as a number; 0 without one.</summary>
        public long LngValue(string sql)
        {
            using (System.Data.IDbCommand command = connection.TBSysConnection.CreateCommand(sql))
            {
                object value = command.ExecuteScalar();
                return value == null || value is DBNull ? 0 : Convert.ToInt64(value, CultureInfo.InvariantCulture);
            }
        }
    }
}

namespace Renritor.Settings
{
    public partial class ApplicationSettings
    {
        public bool ReadBoolean(string theme, string name, Dependency dependency, bool defaultValue)
        {
            bool value;
            string text = ReadString(theme, name, dependency, null);
            return text != null && bool.TryParse(text, out value) ? value : defaultValue;
        }
    }
}
