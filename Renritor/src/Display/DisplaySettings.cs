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
