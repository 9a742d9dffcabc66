using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Globalization;

namespace Renritor.Data
{
    /// <summary>
    /// The feature classes of a data connection: its tables (each with an ID column, its features' FIDs) in
    /// the database's order, a class's number being its place there. Which class holds a FID the product's
    /// FID table TB_UFID (FID, TABLE_NAME) says.
    /// </summary>
    public class FeatureClasses : IEnumerable<FeatureClass>
    {
        private readonly TBConnection connection;
        private readonly List<FeatureClass> classes = new List<FeatureClass>();

        public FeatureClasses(TBConnection connection)
        {
            this.connection = connection;
            using (IDbCommand command = connection.TBSysConnection.CreateCommand("SELECT name FROM sqlite_master WHERE type = 'table' ORDER BY rowid"))
            using (IDataReader reader = command.ExecuteReader())
            {
                while (reader.Read())
                    classes.Add(new FeatureClass(connection, reader.GetString(0), FeatureClassType.Unknown) { ID = classes.Count + 1 });
            }
        }

        /// <summary>The class of the table name (any case); null for none.</summary>
        public FeatureClass this[string name]
        {
            get { return classes.Find(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase)); }
        }

        /// <summary>The class TB_UFID names for the FID; null where it names none.</summary>
        public FeatureClass GetFeatureClassWithFID(long fid)
        {
            using (IDbCommand command = connection.TBSysConnection.CreateCommand("SELECT TABLE_NAME FROM TB_UFID WHERE FID = @fid", "@fid", fid))
            {
                object name = command.ExecuteScalar();
                return name == null || name is DBNull ? null : this[(string)name];
            }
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
        /// <summary>The class's number among its connection's classes.</summary>
        public long ID { get; set; }

        /// <summary>The feature of the FID with its columns as attributes (a point where it has X and Y); null where the class has none.</summary>
        public Feature GetFeature(long fid)
        {
            using (IDbCommand command = Connection.TBSysConnection.CreateCommand("SELECT * FROM \"" + Name.Replace("\"", "\"\"") + "\" WHERE ID = @fid", "@fid", fid))
            using (IDataReader reader = command.ExecuteReader())
            {
                if (!reader.Read())
                    return null;
                Feature feature = new Feature(this, fid);
                for (int i = 0; i < reader.FieldCount; i++)
                    feature.Attributes.Add(new Attribute(reader.GetName(i), reader.GetValue(i)));
                Attribute x = feature.Attributes["X"], y = feature.Attributes["Y"];
                if (x != null && y != null && !x.IsDBNull && !y.IsDBNull)
                    feature.Geometry = new Renritor.Graphic.Point(x.ValueDouble, y.ValueDouble);
                return feature;
            }
        }
    }

    /// <summary>The features of FIDs, each from the class that holds it; FIDs of no class are left out.</summary>
    public class FeatureList : List<Feature>
    {
        public FeatureList(TBConnection connection, long[] fids, bool withGeometry)
        {
            foreach (long fid in fids)
            {
                FeatureClass featureClass = connection.FeatureClasses.GetFeatureClassWithFID(fid);
                Feature feature = featureClass == null ? null : featureClass.GetFeature(fid);
                if (feature == null)
                    continue;
                if (!withGeometry)
                    feature.Geometry = null;
                Add(feature);
            }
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
        /// <summary>The map server symbol library and the symbol in it the map marks points with.</summary>
        public string WebSymbolLibrary { get; set; }

        public string WebSymbolName { get; set; }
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
