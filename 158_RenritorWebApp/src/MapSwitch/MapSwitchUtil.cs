/*
 * Turns MapInfo entries into the object-literal strings used by the web client, and keeps shared
 * session values in step when the active map changes. The two templates differ only in the extra
 * Boundary block. SetFusionMapNameForMapDefinition resolves a runtime map name to its definition
 * through MapInfoGetter. It then hands off to ChangeMapNameForMapDefinition, which updates the
 * infos and the client's shared values.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Web;

namespace Renritor.Web.App.MapSwitch
{
	public static class MapSwitchUtil
	{
		/// <summary>
		/// Doubled braces are literal braces under string.Format. Placeholders 0 to 17 are filled
		/// in the argument order used by GetMapInfoJSON.
		/// </summary>
		private const string JSON_TEMPLATE = @"
{{
	DisplayModel : '{0}',
	DisplayModelMapId : '{1}',
	DisplayModelMapName : '{2}',
	ComboItemText : '{3}',
	ComboItemValue : '{4}',
	MapName : '{5}',
	MapDefinition : '{6}',
	MeterPerUnit : {7},
	UnitsType : '{8}',
	BgColor : '{9}',
	ScaleScript : '{10}',
	Locale: '{11}',
	SessionId: '{12}',
	IsDefault: {13},
	Extent: {{
		minX: {14},
		minY: {15},
		maxX: {16},
		maxY: {17}
	}}
}}";

		/// <summary>
		/// Holds the same fields as JSON_TEMPLATE plus a Boundary block in slots 18 to 21.
		/// </summary>
		private const string WiTH_BOUND_JSON_TEMPLATE = @"
{{
	DisplayModel : '{0}',
	DisplayModelMapId : '{1}',
	DisplayModelMapName : '{2}',
	ComboItemText : '{3}',
	ComboItemValue : '{4}',
	MapName : '{5}',
	MapDefinition : '{6}',
	MeterPerUnit : {7},
	UnitsType : '{8}',
	BgColor : '{9}',
	ScaleScript : '{10}',
	Locale: '{11}',
	SessionId: '{12}',
	IsDefault: {13},
	Extent: {{
		minX: {14},
		minY: {15},
		maxX: {16},
		maxY: {17}
	}},
	Boundary: {{
		minX: {18},
		minY: {19},
		maxX: {20},
		maxY: {21}
	}}
}}";

		public static string GetMapInfoJSON(MapInfo info, string sessionID, string locale)
		{
			double[] extents = info.Extents;
			// Header rows, which have an empty map name, show the display model name. Map rows
			// show the HTML-encoded map name indented by six non-breaking spaces. Numbers use the
			// invariant culture so decimals get a dot, and null extents become four zeros.
			return string.Format(
				JSON_TEMPLATE,
				info.DisplayModelName,
				info.DisplayModelMapId,
				info.DisplayModelMapName,
				string.IsNullOrEmpty(info.DisplayModelMapName) ? info.DisplayModelName : "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" + HttpUtility.HtmlEncode(info.DisplayModelMapName),
				GetWebDisplayModelID(info),
				info.MapName,
				info.MapDef,
				Convert.ToString(info.MetersPerUnit, CultureInfo.InvariantCulture),
				info.UnitsType,
				info.BgColor,
				info.ScaleCreationCode,
				locale,
				sessionID,
				info.IsDefault ? "true" : "false",
				(extents == null) ? "0" : extents[0].ToString(CultureInfo.InvariantCulture),
				(extents == null) ? "0" : extents[1].ToString(CultureInfo.InvariantCulture),
				(extents == null) ? "0" : extents[2].ToString(CultureInfo.InvariantCulture),
				(extents == null) ? "0" : extents[3].ToString(CultureInfo.InvariantCulture));
		}

		/// <summary>
		/// boundary must hold at least four values in minX, minY, maxX, maxY order, as
		/// PreviewSwitchResult.NewBoundary supplies them.
		/// </summary>
		public static string GetMapInfoJSONWithBoundary(MapInfo info, string sessionID, string locale, double[] boundary)
		{
			double[] extents = info.Extents;
			return string.Format(
				WiTH_BOUND_JSON_TEMPLATE,
				info.DisplayModelName,
				info.DisplayModelMapId,
				info.DisplayModelMapName,
				string.IsNullOrEmpty(info.DisplayModelMapName) ? info.DisplayModelName : "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" + HttpUtility.HtmlEncode(info.DisplayModelMapName),
				GetWebDisplayModelID(info),
				info.MapName,
				info.MapDef,
				Convert.ToString(info.MetersPerUnit, CultureInfo.InvariantCulture),
				info.UnitsType,
				info.BgColor,
				info.ScaleCreationCode,
				locale,
				sessionID,
				info.IsDefault ? "true" : "false",
				(extents == null) ? "0" : extents[0].ToString(CultureInfo.InvariantCulture),
				(extents == null) ? "0" : extents[1].ToString(CultureInfo.InvariantCulture),
				(extents == null) ? "0" : extents[2].ToString(CultureInfo.InvariantCulture),
				(extents == null) ? "0" : extents[3].ToString(CultureInfo.InvariantCulture),
				boundary[0].ToString(CultureInfo.InvariantCulture),
				boundary[1].ToString(CultureInfo.InvariantCulture),
				boundary[2].ToString(CultureInfo.InvariantCulture),
				boundary[3].ToString(CultureInfo.InvariantCulture));
		}

		public static string GetWebDisplayModelID(MapInfo info)
		{
			// Display model "DM1" with map "M2" gives "DM1,M2", and its header entry gives "DM1,".
			return string.Format("{0},{1}", info.DisplayModelID, info.DisplayModelMapId);
		}

		public static void SetFusionMapNameForMapDefinition(string mapName, MapInfo[] infos, Client client)
		{
			var mapInfoGetter = (MapInfoGetter)client.CreateInstance(typeof(MapInfoGetter));
			// An unknown map name yields an empty definition, which makes the next call do
			// nothing.
			string mapDefinition = mapInfoGetter.GetMapDefinitionForMapNameOrEmpty(mapName);
			ChangeMapNameForMapDefinition(mapDefinition, mapName, infos, client);
		}

		public static void ChangeMapNameForMapDefinition(string mapDefinition, string mapName, MapInfo[] infos, Client client)
		{
			if (string.IsNullOrEmpty(mapDefinition))
			{
				return;
			}
			// Without infos, only the definition-to-name mapping is recorded.
			if (infos == null)
			{
				client.SetSharedValue("MapInfoMapName_" + mapDefinition, mapName);
				return;
			}
			bool changed = false;
			var allMapNames = new List<string>();
			foreach (MapInfo info in infos)
			{
				// Entries with an empty MapDef are skipped and keep their IsDefault. Every other
				// entry is cleared, and only the matching ones are set as default.
				if (!string.IsNullOrEmpty(info.MapDef))
				{
					if (info.IsDefault)
					{
						info.IsDefault = false;
					}
					if (string.Equals(mapDefinition, info.MapDef))
					{
						info.IsDefault = true;
						// The matching definition and the given name become the current map in
						// shared values even when the name is unchanged.
						client.SetSharedValue("MgMapDefinition", info.MapDef);
						client.SetSharedValue("MgMapName", mapName);
						if (!string.Equals(mapName, info.MapName))
						{
							changed = true;
							info.MapName = mapName;
							client.SetSharedValue("MapInfoMapName_" + info.MapDef, info.MapName);
						}
					}
					// Names are collected without duplicates, in list order, after any rename.
					if (!allMapNames.Contains(info.MapName))
					{
						allMapNames.Add(info.MapName);
					}
				}
			}
			// The joined list is rewritten only when some entry's name changed, so names "MapA0"
			// and "MapB0" give "MapA0.MapB0".
			if (!changed)
			{
				return;
			}
			var mapNames = new StringBuilder();
			foreach (string name in allMapNames)
			{
				mapNames.Append(".").Append(name);
			}
			string mapNamesStr = mapNames.ToString();
			client.SetSharedValue("MapInfoAllMapsName", string.IsNullOrEmpty(mapNamesStr) ? string.Empty : mapNamesStr.Substring(1));
		}
	}
}
