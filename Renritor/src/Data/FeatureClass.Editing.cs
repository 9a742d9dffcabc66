using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;

namespace Renritor.Data
{
    public partial class FeatureClass
    {
        /// <summary>
        /// Writes the feature's geometry back to its row: a point into the row's X and Y columns (as the
        /// data model keeps point features) and, where the table has one, its geometry column GEOM (as the
        /// feature data provider and the plots read it); false where the geometry has no columns to go into
        /// or no row of the feature's id was changed.
        /// </summary>
        public bool UpdateFeature(ref Feature feature)
        {
            Renritor.Graphic.Point point = feature.Geometry as Renritor.Graphic.Point;
            if (null == point || null == feature.Attributes["X"] || null == feature.Attributes["Y"])
                return false;
            string sql = "UPDATE \"" + Table.Replace("\"", "\"\"") + "\" SET X = @x, Y = @y" + (null == feature.Attributes["GEOM"] ? "" : ", GEOM = @geom") + " WHERE ID = @fid";
            using (IDbCommand command = Connection.TBSysConnection.CreateCommand(sql, "@x", point.X))
            {
                foreach (KeyValuePair<string, object> value in new[] { new KeyValuePair<string, object>("@y", point.Y), new KeyValuePair<string, object>("@fid", feature.FID),
                    new KeyValuePair<string, object>("@geom", string.Format(CultureInfo.InvariantCulture, "POINT ({0} {1})", point.X, point.Y)) })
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
