using System.Collections.Generic;
using Renritor.Display.Settings;
using Renritor.Forms;
using Renritor.Plot.Data;

namespace Renritor.Plot.Web.DisplayModel
{
    using Application = Renritor.Forms.Application; // not the namespace Renritor.Plot.Web.Application
    /// <summary>
    /// Helper class to check mapping settings of display model to mapdefinition
    /// </summary>
    internal class DisplayModelSettings
    {
        #region Fields

        readonly Application mApplication;
        readonly IDictionary<string, KeyValuePair<string, IDictionary<string, KeyValuePair<string, string>>>> displayModelInfoToMapDefinition;

        #endregion 
        #region Constructor

        internal DisplayModelSettings(Application application)
        {
            mApplication = application;

            ISettings settings = application.Services.GetService<ISettings>();
            displayModelInfoToMapDefinition = settings.DisplayModelMappingToMapDefinition;
        }

        #endregion

        #region Methods

        /// <summary>
        /// get datamodel/datamodelmap to mapdefinition/mapname dictionary
        /// </summary>
        internal IDictionary<KeyValuePair<string, string>, IDictionary<string, KeyValuePair<string, string>>> DisplayModelMaps
        {
            get
            {
                IDictionary<KeyValuePair<string, string>, IDictionary<string, KeyValuePair<string, string>>> result = new Dictionary<KeyValuePair<string, string>, IDictionary<string, KeyValuePair<string, string>>>();
                foreach (string displayModelRefs in displayModelInfoToMapDefinition.Keys)
                {
                    KeyValuePair<string, IDictionary<string, KeyValuePair<string, string>>> mapDefinitions = displayModelInfoToMapDefinition[displayModelRefs];
                    string displayModel = mapDefinitions.Key;
                    result.Add(new KeyValuePair<string, string>(displayModelRefs, displayModel), displayModelInfoToMapDefinition[displayModelRefs].Value);
                }
                return result;
            }
        }

        /// <summary>
        /// Gets the map Name for a plot display model or the default.
        /// </summary>
        /// <param name="info">The plot or <c>null</c>.</param>
        /// <returns>The map name for the plots display model or the default value.</returns>
        internal string MapNameForPlotDisplayModelOrDefault(IPlotDisplayModelInfo info)
        {
            if (info != null) return MapNameForDisplayModelMapOrDefault(info.DisplayModel, info.DisplayModelMap);
            return MapNameForDisplayModelMapOrDefault(null, null);
        }

        /// <summary>
        /// Gets the map name for a displaymodel or the default.
        /// </summary>
        private string MapNameForDisplayModelMapOrDefault(string displayModelID, string displayModelMapId)
        {
            string defaultMapName = mApplication.SharedValues.GetValue("MgMapName");
            string mapDef = MapDefinitionForDisplayModelMapOrEmpty(displayModelID, displayModelMapId);

            if (!string.IsNullOrEmpty(mapDef) && mApplication.SharedValues.ContainsKey("MapInfoMapName_" + mapDef))
            {
                string mapName = mApplication.SharedValues.GetValue("MapInfoMapName_" + mapDef);
                if (!string.IsNullOrEmpty(mapName)) return mapName;
            }
            return defaultMapName;
        }

        /// <summary>
        /// Gets the map definition for a plot display model or the default.
        /// </summary>
        /// <param name="info">The plot or <c>null</c>.</param>
        /// <returns>The map definition for the plots display model or the default value.</returns>
        internal string MapDefinitionForPlotDisplayModelOrDefault(IPlotDisplayModelInfo info)
        {
            if (info != null) return MapDefinitionForDisplayModelOrDefault(info.DisplayModel, info.DisplayModelMap);
            return MapDefinitionForDisplayModelOrDefault(null, null);
        }

        /// <summary>
        /// Gets the map definition for a specific display model or the default.
        /// </summary>
        /// <param name="displayModelID">The id of the display model.</param>
        /// <returns>The default or the map definition fot the display model.</returns>
        private string MapDefinitionForDisplayModelOrDefault(string displayModelID, string displayModelMapId)
        {
            string defaultMap = mApplication.SharedValues.GetValue("MgMapDefinition");
            string result = MapDefinitionForDisplayModelMapOrEmpty(displayModelID, displayModelMapId);

            if (!string.IsNullOrEmpty(result)) return result;
            return defaultMap;
        }


        /// <summary>
        /// get mapdefinition by display model and datamodel id
        /// </summary>
        private string MapDefinitionForDisplayModelMapOrEmpty(string displayModelID, string displayModelMapId)
        {
            if (string.IsNullOrEmpty(displayModelID) || !displayModelInfoToMapDefinition.ContainsKey(displayModelID)) return string.Empty;

            IDictionary<string, KeyValuePair<string, string>> displayMaps = displayModelInfoToMapDefinition[displayModelID].Value;
            if (displayModelMapId != null && displayMaps.ContainsKey(displayModelMapId)) return displayMaps[displayModelMapId].Value;
            return string.Empty;
        }

        #endregion
    }
}
