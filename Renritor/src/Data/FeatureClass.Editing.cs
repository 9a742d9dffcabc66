using System;
using System.Collections.Generic;
using System.Data;

namespace Renritor.Data
{
    /// <summary>The feature classes of a data connection by name: the tables of its database.</summary>
    public class FeatureClassCollection
    {
        private readonly TBConnection connection;

        internal FeatureClassCollection(TBConnection connection)
        {
            this.connection = connection;
        }

        public bool Contains(string name)
        {
            if (string.IsNullOrEmpty(name))
                return false;
            using (IDbCommand command = connection.TBSysConnection.CreateCommand(
                "SELECT COUNT(*) FROM sqlite_master WHERE type = 'table' AND name = @name COLLATE NOCASE", "@name", name))
                return Convert.ToInt64(command.ExecuteScalar()) > 0;
        }

        /// <summary>The feature class of the name; null where the database has no such table.</summary>
        public FeatureClass this[string name]
        {
            get { return Contains(name) ? new FeatureClass(connection, name, FeatureClassType.Unknown) : null; }
        }
    }

    public partial class TBConnection
    {
        public FeatureClassCollection FeatureClasses
        {
            get { return new FeatureClassCollection(this); }
        }
    }

    public partial class FeatureClass
    {
        /// <summary>The feature of the id with its attributes; null where there is none.</summary>
        public Feature GetFeature(long fid)
        {
            return Connection.GetFeature(Name, fid);
        }

        /// <summary>
        /// Writes the feature's geometry back to its row: a point into the row's X and Y columns (as the
        /// data model keeps point features); false where the geometry has no columns to go into or no row
        /// of the feature's id was changed.
        /// </summary>
        public bool UpdateFeature(ref Feature feature)
        {
            Renritor.Graphic.Point point = feature.Geometry as Renritor.Graphic.Point;
            if (null == point || null == feature.Attributes["X"] || null == feature.Attributes["Y"])
                return false;
            string sql = "UPDATE \"" + Name.Replace("\"", "\"\"") + "\" SET X = @x, Y = @y WHERE ID = @fid";
            using (IDbCommand command = Connection.TBSysConnection.CreateCommand(sql, "@x", point.X))
            {
                foreach (KeyValuePair<string, object> value in new[] { new KeyValuePair<string, object>("@y", point.Y), new KeyValuePair<string, object>("@fid", feature.FID) })
                {
                    IDbDataParameter parameter = command.CreateParameter();
                    parameter.ParameterName = value.Key;
                    parameter.Value = value.Value;
                    command.Parameters.Add(parameter);
                }
                return command.ExecuteNonQuery() == 1;
            }
        }
    }
}
