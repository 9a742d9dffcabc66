using System.Collections.Generic;

namespace Renritor.Display.Settings
{
    /// <summary>The display settings service of a session.</summary>
    public interface ISettings
    {
        /// <summary>
        /// Display models by id: each its name and its maps (by map id: the map's name and its map
        /// server map definition).
        /// </summary>
        IDictionary<string, KeyValuePair<string, IDictionary<string, KeyValuePair<string, string>>>> DisplayModelMappingToMapDefinition { get; }
    }
}

namespace Renritor.Display.Settings
{
    using System.Data;
    using Renritor.Data.Sys;
    using Renritor.Services;

    /// <summary>
    /// The display settings of a signed-in session, read from the system tables: the display models
    /// (TB_DISPLAYMODEL) and the maps each shows (TB_DISPLAYMODEL_MAP, with their map server map definitions).
    /// </summary>
    public class DisplaySettings : ISettings, IService
    {
        private readonly IDictionary<string, KeyValuePair<string, IDictionary<string, KeyValuePair<string, string>>>> models =
            new Dictionary<string, KeyValuePair<string, IDictionary<string, KeyValuePair<string, string>>>>();

        public DisplaySettings(SysConnection connection)
        {
            using (IDbCommand command = connection.CreateCommand("SELECT ID, NAME FROM TB_DISPLAYMODEL ORDER BY ID"))
            using (IDataReader reader = command.ExecuteReader())
            {
                while (reader.Read())
                    models[reader.GetValue(0).ToString()] = new KeyValuePair<string, IDictionary<string, KeyValuePair<string, string>>>(reader.GetString(1), new Dictionary<string, KeyValuePair<string, string>>());
            }
            using (IDbCommand command = connection.CreateCommand("SELECT DISPLAYMODEL_ID, MAP_ID, NAME, MAP_DEFINITION FROM TB_DISPLAYMODEL_MAP ORDER BY DISPLAYMODEL_ID, MAP_ID"))
            using (IDataReader reader = command.ExecuteReader())
            {
                while (reader.Read())
                {
                    KeyValuePair<string, IDictionary<string, KeyValuePair<string, string>>> model;
                    if (models.TryGetValue(reader.GetValue(0).ToString(), out model))
                        model.Value[reader.GetValue(1).ToString()] = new KeyValuePair<string, string>(reader.GetString(2), reader.IsDBNull(3) ? string.Empty : reader.GetString(3));
                }
            }
        }

        public IDictionary<string, KeyValuePair<string, IDictionary<string, KeyValuePair<string, string>>>> DisplayModelMappingToMapDefinition
        {
            get { return models; }
        }

        public bool IsCompatible(IService service)
        {
            return !(service is ISettings);
        }

        public void RegisterRequiredServices()
        {
        }
    }
}
