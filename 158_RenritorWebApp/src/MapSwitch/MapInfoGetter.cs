/*
 * Builds the list of maps the web client can switch to, backed by MapGuide, and previews the view
 * extent that a map switch would give. MapInfos walks the display-model settings and creates a
 * runtime map for each distinct map definition in the caller's MapGuide session. It fills each
 * MapInfo through FetchMapInfo and caches the resulting array on the instance. PreviewSwitch opens
 * the target and current runtime maps, turns the current view into a rectangle with
 * GetViewBoundary, and transforms that rectangle from the drawing coordinate system into the
 * target's. Shared application values carry the session id, the current map name and the
 * map-definition-to-name mapping across calls, and each public entry point opens its own site
 * connection through GetConnection.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using System.Xml.XPath;
using JetBrains.Annotations;
using log4net;
using OSGeo.MapGuide;
using Renritor.CoordinateSystem.API;
using Renritor.Data.Sys;
using Renritor.Display.Settings;
using Renritor.Exception;
using Renritor.Forms.Web;
using Renritor.Graphic;
using Renritor.Web.App.Properties;

namespace Renritor.Web.App.MapSwitch
{
	public class MapInfoGetter : PageLogic
	{
		public MapInfoGetter(Forms.Application application)
			: base(application)
		{
		}

		/// <summary>
		/// Gets the map definition for the given map name.
		/// </summary>
		/// <param name="mapName">Name of the map.</param>
		/// <returns>MapDefinition id, or <see cref="String.Empty"/>  if not found</returns>
		public string GetMapDefinitionForMapNameOrEmpty(string mapName)
		{
			// A null or empty name returns empty without opening any connection.
			if (string.IsNullOrEmpty(mapName))
			{
				return string.Empty;
			}
			MgSiteConnection connection = GetConnection();
			var resourceService = (MgResourceService)(connection.CreateService(MgServiceType.ResourceService));
			var mgMap = new MgMap();
			try
			{
				// mapName names an existing runtime map in the session, not a map definition id. A
				// missing map raises MgResourceNotFoundException, which the catch below turns into
				// the empty result.
				mgMap.Open(resourceService, mapName);

				return mgMap.MapDefinition.ToString(); 
			}
			catch (MgResourceNotFoundException)
			{
				return string.Empty;
			}			
			finally
			{
				// The map, service and connection are disposed on every path out of the try,
				// including the not-found return.
				mgMap.Dispose();
				resourceService.Dispose();
				connection.Dispose();
			}
		}

		/// <summary>
		/// Previews the switch.
		/// </summary>
		/// <param name="mapName">Name of the map.</param>
		/// <returns>serialized <see cref="PreviewSwitchResult"/></returns>
		[NotNull]
		public PreviewSwitchResult PreviewSwitch([NotNull] string mapName)
		{
			if (string.IsNullOrEmpty(mapName))
			{
				throw new ArgumentNullException("mapName");
			}

			// Coordinate-system failures and MgApplicationException become a result with
			// ErrorMessage set. Any other MgException is rethrown wrapped in
			// SerializableMgException.
			try
			{
				return PreviewSwitchInternal(mapName);
			}
			catch (CoordinateSystemException e)
			{
				logger.Error(string.Format("Unable to validate the current coordinate system configuration using map '{0}' - caught the following exception:", mapName), e);
				// The map name goes only into the log; the returned message is the fixed
				// validation text.
				return new PreviewSwitchResult { ErrorMessage = Resources.SwitchMapCsValidationError };
			}
			catch (MgApplicationException e)
			{
				logger.Error("Unable to retrieve the current coordinate system configuration from MapGuide server - caught the following exception:", e);
				return new PreviewSwitchResult { ErrorMessage = string.Format(Resources.SwitchMapMgAppError, mapName) };
			}
			catch (MgException ex)
			{
				throw new SerializableMgException(ex);
			}
		}

		/// <summary>
		/// Previews the switch.
		/// </summary>
		/// <param name="mapName">Name of the map.</param>
		/// <returns>serialized <see cref="PreviewSwitchResult"/></returns>
		[NotNull]
		private PreviewSwitchResult PreviewSwitchInternal([NotNull] string mapName)
		{
			using (var connectionWrapper = new MgDisposableWrapper<MgSiteConnection>(GetConnection()))
			using (var resourceServiceWrapper = new MgDisposableWrapper<MgResourceService>((MgResourceService)connectionWrapper.MgObject.CreateService(MgServiceType.ResourceService)))
			using (var mapWrapper = new MgDisposableWrapper<MgMap>(new MgMap()))
			{
				ICoordinateSystem newCs = null;
				mapWrapper.MgObject.Open(resourceServiceWrapper.MgObject, mapName);

				string newMapWktString = mapWrapper.MgObject.MapSRS;
				// An empty SRS leaves newCs null, and ValidateCsConversion and the transformation
				// lookup below receive that null as is.
				if (!string.IsNullOrEmpty(newMapWktString))
				{
					newCs = Application.MapInterface.CoordinateSystems.CreateFromWKT(newMapWktString);
				}
				if (!Application.MapInterface.ValidateCsConversion(newCs, true))
				{
					return new PreviewSwitchResult() { ErrorMessage = String.Format(Resources.SwitchMapNewMapCSIncompatible, mapName) };
				}

				// The drawing coordinate system is the source of the transformation, and the
				// target map's system is its destination.
				ICoordinateSystem drawingCs = Application.MapInterface.DrawingCoordinateSystem;

				Polygon viewBoundary;
				using (var currentMapWrapper = new MgDisposableWrapper<MgMap>(new MgMap()))
				{
					// The current map name comes from shared values. The current map supplies the
					// view scale, display size and centre that become the boundary.
					string currentMapName = Application.SharedValues.GetValue(SHARED_VALUE_MG_MAP_NAME);
					currentMapWrapper.MgObject.Open(resourceServiceWrapper.MgObject, currentMapName);
					viewBoundary = GetViewBoundary(currentMapWrapper.MgObject);
					// GetViewBoundary returns null when any of scale, width, height or DPI is
					// zero, and that is reported as a boundary fetch error.
					if (viewBoundary == null)
					{
						return new PreviewSwitchResult { ErrorMessage = String.Format(Resources.SwitchMapViewBoundaryFetchError, mapName) };
					}
				}

				BoundingCube mapBoundary;
				// When neither side has a coordinate system, the bounds of the view rectangle are
				// returned untransformed.
				if (drawingCs == null && newCs == null)
				{
					mapBoundary = viewBoundary.Bounds;
					return new PreviewSwitchResult { NewBoundary = new[] { mapBoundary.MinX, mapBoundary.MinY, mapBoundary.MaxX, mapBoundary.MaxY } };
				}
				ITransformation transformation = Application.MapInterface.Transformations.Create(drawingCs, newCs);
				if (transformation == null)
				{
					return new PreviewSwitchResult { ErrorMessage = String.Format(Resources.SwitchMapTransformCreateError, drawingCs.Name, newCs.Name) };
				}

				// The whole polygon is transformed before its bounds are taken, so the result is
				// always an axis-aligned box in minX, minY, maxX, maxY order.
				mapBoundary = transformation.Transform(viewBoundary).Bounds;
				return new PreviewSwitchResult { NewBoundary = new[] { mapBoundary.MinX, mapBoundary.MinY, mapBoundary.MaxX, mapBoundary.MaxY } };
			}
		}

		/// <summary>
		/// Get the view boundary of a Map
		/// </summary>
		/// <param name="map">The Map</param>
		/// <returns>The boundary of the map view</returns>
		private Polygon GetViewBoundary(MgMapBase map)
		{
			string wkt = map.GetMapSRS();

			// Without an SRS the map units are taken as meters (factor 1). Otherwise the factor is
			// meters per one map unit, for example 0.3048 for feet.
			var convertMetersPerUnit = 1.0d;
			if (!string.IsNullOrEmpty(wkt))
			{
				using (var factoryWrapper = new MgDisposableWrapper<MgCoordinateSystemFactory>(new MgCoordinateSystemFactory()))
				using (var cordSysWrapper = new MgDisposableWrapper<MgCoordinateSystem>(factoryWrapper.MgObject.Create(wkt)))
				{
					convertMetersPerUnit = cordSysWrapper.MgObject.ConvertCoordinateSystemUnitsToMeters(1.0d);
				}
			}

			double viewScale = map.ViewScale;
			double displayWidth = map.DisplayWidth;
			double displayHeight = map.DisplayHeight;
			double displayDpi = map.DisplayDpi;
			if (viewScale == 0.0d || displayWidth == 0.0d || displayHeight == 0.0d || displayDpi == 0.0d)
			{
				return null;
			}

			// Example: at 96 DPI a pixel is 1 / (39.37 × 96) ≈ 0.0002646 m. At scale 1000 and a
			// width of 800 px the view is about 211.7 m wide, which is about 694.5 units in a
			// feet-based system.
			double metersPerPixel = 1.0d / (39.37007874015748d * map.DisplayDpi); // 39.37 inch/m
			double realWidthInMeters = viewScale * displayWidth * metersPerPixel;
			double realHeightInMeters = viewScale * displayHeight * metersPerPixel;

			double widthInMap = realWidthInMeters / convertMetersPerUnit;
			double heightInMap = realHeightInMeters / convertMetersPerUnit;

			// Builds a closed five-point ring centred on the view centre. It starts and ends at
			// the lower-left corner and runs through upper-left, upper-right and lower-right.
			using (MgDisposableWrapper<MgCoordinate> mgCs = new MgDisposableWrapper<MgCoordinate>(map.ViewCenter.Coordinate))
				return new Polygon(
					new List<LinePoint>() {
					new LinePoint(mgCs.MgObject.X - widthInMap / 2, mgCs.MgObject.Y - heightInMap / 2),
					new LinePoint(mgCs.MgObject.X - widthInMap / 2, mgCs.MgObject.Y + heightInMap / 2),
					new LinePoint(mgCs.MgObject.X + widthInMap / 2, mgCs.MgObject.Y + heightInMap / 2),
					new LinePoint(mgCs.MgObject.X + widthInMap / 2, mgCs.MgObject.Y - heightInMap / 2),
					new LinePoint(mgCs.MgObject.X - widthInMap / 2, mgCs.MgObject.Y - heightInMap / 2)
				});
		}

		/// <summary>
		/// Infos the specified locale.
		/// </summary>
		/// <param name="locale">The locale.</param>
		/// <returns>MapInfo</returns>
		public MapInfo[] MapInfos(string locale)
		{
			// The cache is per instance and ignores locale, so a later call returns the first
			// call's array whatever locale is passed.
			if (this.mapInfoCache != null)
			{
				return this.mapInfoCache;
			}
			MgSiteConnection conn = null;
			MgResourceService resourceService = null;
			try
			{
				List<MapInfo> result = new List<MapInfo>();
				Dictionary<string, MapInfo> existedMapDef = new Dictionary<string, MapInfo>();
				bool hasDefaultMap = false;

				// Set the path to find localized strings.
				MgLocalizer.SetLocalizedFilesPath(this.Application.RootDirectory + "..\\localized\\");
				conn = this.GetConnection();
				resourceService = (MgResourceService)conn.CreateService(MgServiceType.ResourceService);
				string defaultMapDefinition = null;
				try
				{
					// An MgException while resolving the default map definition is swallowed, and
					// like a null result it ends in the MapSwitchException below.
					defaultMapDefinition = this.GetMapDefinition(this.Application.Workspace, resourceService);
				}
				catch (MgException)
				{
				}
				if (string.IsNullOrEmpty(defaultMapDefinition))
				{
					throw new MapSwitchException(Resources.Exception_CanNotGetDefaultMapDefinition);
				}
				this.Application.SharedValues.SetValue("DefaultMapDefinition", defaultMapDefinition);

				var defMapDefinitionId = new MgResourceIdentifier(defaultMapDefinition);
				string defMapName = defMapDefinitionId.GetName();

				Renritor.Display.Settings.ISettings setting = Application.Services.GetService<ISettings>();
				// Maps each display model id to its display name plus a dictionary of map id to
				// (map display name, map definition id).
				IDictionary<string, KeyValuePair<string, IDictionary<string, KeyValuePair<string, string>>>> displayModels = setting.DisplayModelMappingToMapDefinition;

				var nameAlreadyUse = new List<string>();

				foreach (string displayModelId in displayModels.Keys)
				{
					// Each display model first gets a header entry whose map id, map name and
					// MapDef are empty.
					result.Add(new MapInfo() { DisplayModelID = displayModelId, DisplayModelName = displayModels[displayModelId].Key, DisplayModelMapId = string.Empty, DisplayModelMapName = string.Empty, MapDef = string.Empty });

					IDictionary<string, KeyValuePair<string, string>> mapResources = displayModels[displayModelId].Value;
					foreach (string mapResourcesKey in mapResources.Keys)
					{
						// A map with no definition is listed with an empty MapDef and no MapGuide
						// work is done for it.
						if (string.IsNullOrEmpty(mapResources[mapResourcesKey].Value))
						{
							result.Add(new MapInfo() { DisplayModelID = displayModelId, DisplayModelName = displayModels[displayModelId].Key, DisplayModelMapId = mapResourcesKey, DisplayModelMapName = mapResources[mapResourcesKey].Key, MapDef = string.Empty });
							continue;
						}
						// A definition that was already processed is not created again. The new
						// entry copies the first entry's MapGuide data and is never the default.
						if (existedMapDef.ContainsKey(mapResources[mapResourcesKey].Value))
						{
							MapInfo existedInfo = existedMapDef[mapResources[mapResourcesKey].Value];
							result.Add(new MapInfo()
							{
								DisplayModelID = displayModelId,
								DisplayModelName = displayModels[displayModelId].Key,
								DisplayModelMapId = mapResourcesKey,
								DisplayModelMapName = mapResources[mapResourcesKey].Key,
								MapName = existedInfo.MapName,
								MapDef = existedInfo.MapDef,
								MetersPerUnit = existedInfo.MetersPerUnit,
								UnitsType = existedInfo.UnitsType,
								BgColor = existedInfo.BgColor,
								ScaleCreationCode = existedInfo.ScaleCreationCode,
								IsDefault = false
							});
							continue;
						}


						var mgMap = new MgMap();
						var info = new MapInfo() { DisplayModelID = displayModelId, DisplayModelName = displayModels[displayModelId].Key, DisplayModelMapId = mapResourcesKey, DisplayModelMapName = mapResources[mapResourcesKey].Key, MapDef = mapResources[mapResourcesKey].Value };
						// The default is matched by exact string equality with the default
						// definition id.
						info.IsDefault = info.MapDef.Equals(defaultMapDefinition);
						var mapDefinitionId = new MgResourceIdentifier(info.MapDef);

						// if can not find resource file
						if (!resourceService.ResourceExists(mapDefinitionId))
						{
							info.MapDef = string.Empty;
							result.Add(info);
							continue;
						}

						// Picks a runtime name not yet in nameAlreadyUse, for example
						// "MapParcels0", or "MapParcels1" if that name is taken.
						info.MapName = GetNonRepetitionMapName(mapDefinitionId.GetName(), nameAlreadyUse);
						mgMap.Create(resourceService, mapDefinitionId, info.MapName);
						mapDefinitionId.Dispose();

						// create a MgSelection to avoid GetBackground Color problem
						var mySel = new MgSelection(mgMap);
						// The selection is saved under the same runtime name before FetchMapInfo
						// reads the background color.
						mySel.Save(resourceService, info.MapName);
						mySel.Dispose();
						this.FetchMapInfo(mgMap, info, locale);

						if (!info.IsDefault)
						{
							// Non-default maps are saved into the session repository as
							// Session:{sessionId}//{MapName}.Map. The default map is not saved
							// here.
							var repositionedMapDefinitionId = new MgResourceIdentifier(string.Format("Session:{0}//{1}.{2}", this.Application.SharedValues.GetValue(SHARED_VALUE_MG_SESSION_ID), info.MapName, "Map"));
							mgMap.Save(resourceService, repositionedMapDefinitionId);
							repositionedMapDefinitionId.Dispose();
						}
						mgMap.Dispose();
						if (info.IsDefault)
						{
							// The default entry's name comes from a stored MapInfoMapName_ value
							// for its definition if one exists, else from the default definition's
							// resource name. Its combo value is stored as MgDisplayModelMap.
							info.MapName = this.Application.SharedValues.ContainsKey("MapInfoMapName_" + info.MapDef) ? this.Application.SharedValues.GetValue("MapInfoMapName_" + info.MapDef) : defMapName;
							this.Application.SharedValues.SetValue("MgDisplayModelMap", MapSwitchUtil.GetWebDisplayModelID(info));
							hasDefaultMap = true;
						}
						// The name is recorded as used before any replacement from shared values
						// below.
						nameAlreadyUse.Add(info.MapName);
						// The first name stored for a definition wins: later runs replace
						// info.MapName with the stored value rather than overwriting it.
						if (!this.Application.SharedValues.ContainsKey("MapInfoMapName_" + info.MapDef))
						{
							this.Application.SharedValues.SetValue("MapInfoMapName_" + info.MapDef, info.MapName);
						}
						else
						{
							info.MapName = this.Application.SharedValues.GetValue("MapInfoMapName_" + info.MapDef);
						}
						existedMapDef[info.MapDef] = info;
						result.Add(info);
					}
				}

				var mapNames = new StringBuilder();
				foreach (string name in nameAlreadyUse)
				{
					mapNames.Append(".").Append(name);
				}
				// If no display model referenced the default definition, a main-map entry for it
				// is built and placed first in the list.
				if (!hasDefaultMap)
				{
					#region create default map

					#region Dynamic codes
					if (this.Application.SharedValues.ContainsKey("MapInfoMapName_" + defaultMapDefinition))
					{
						defMapName = this.Application.SharedValues.GetValue("MapInfoMapName_" + defaultMapDefinition);
					}
					else
					{
						this.Application.SharedValues.SetValue("MapInfoMapName_" + defaultMapDefinition, defMapName);
					}
					#endregion

					mapNames.Append(".").Append(defMapName);
					var defInfo = new MapInfo() { DisplayModelID = MAIN_MAP_DISPLAY_MODEL_ID, DisplayModelName = Resources.MainMapDisplayModelName, DisplayModelMapId = MAIN_MAP_DISPLAY_MODEL_MAP_ID, DisplayModelMapName = Resources.MainMapDisplayModelMapName, MapDef = defaultMapDefinition, MapName = defMapName };
					using (var mgMap = new MgDisposableWrapper<MgMap>(new MgMap()))
					{
						// This runtime map is created under a fresh unique name only to read its
						// info. defInfo keeps defMapName, and the map is disposed without being
						// saved.
						string name = GetNonRepetitionMapName(defMapName, nameAlreadyUse);
						mgMap.MgObject.Create(resourceService, defMapDefinitionId, name);
						this.FetchMapInfo(mgMap.MgObject, defInfo, locale);
					}
					result.Insert(0, defInfo);

					#endregion
				}
				string mapNamesStr = mapNames.ToString();

				// Names are joined with dots after dropping the leading one, so ".MapA0.MapB0"
				// becomes "MapA0.MapB0". An empty list gives an empty string.
				this.Application.SharedValues.SetValue("MapInfoAllMapsName", string.IsNullOrEmpty(mapNamesStr) ? string.Empty : mapNamesStr.Substring(1));
				this.mapInfoCache = result.ToArray();
				return this.mapInfoCache;
			}
			catch (MgException e)
			{
				throw new SerializableMgException(e);
			}
			finally
			{
				// The service and connection are disposed whether the build succeeded or threw.
				// Each MgMap is disposed inside the loop.
				if (resourceService != null)
				{
					resourceService.Dispose();
				}
				if (conn != null)
				{
					conn.Dispose();
				}
			}

		}

		private string GetMapDefinition(Workspace workspace, MgResourceService resourceService)
		{
			if (workspace == null)
			{
				return null;
			}
			// Each missing step yields null: no workspace, no web layout id, or no such resource.
			string webLayout = workspace.WebLayout;
			if (string.IsNullOrEmpty(webLayout))
			{
				return null;
			}

			using (var webResIdWrapper = new MgDisposableWrapper<MgResourceIdentifier>(new MgResourceIdentifier(webLayout)))
			{
				if (!resourceService.ResourceExists(webResIdWrapper.MgObject))
				{
					return null;
				}

				// Ids ending in WebLayout, in any case, are read through MgWebLayout. Any other
				// resource is parsed as application definition XML.
				if (webLayout.EndsWith("WebLayout", StringComparison.InvariantCultureIgnoreCase))
				{
					using (var webLayoutWrapper = new MgDisposableWrapper<MgWebLayout>(new MgWebLayout(resourceService, webResIdWrapper.MgObject)))
					{
						return webLayoutWrapper.MgObject.GetMapDefinition();
					}
				}

				// if not *.WebLayout, but *.ApplicationDefinition
				// get WidgetSet/MapWidget/MapId's value == Map/ResourceId's value
				using (var reader = new MgDisposableWrapper<MgByteReader>(resourceService.GetResourceContent(webResIdWrapper.MgObject)))
				{
					string appDefinitionXml = reader.MgObject.ToString();

					var document = new XPathDocument(new StringReader(appDefinitionXml));
					XPathNavigator navigator = document.CreateNavigator();

					XPathNodeIterator mapWidgetMapIdNodes = navigator.Select("/ApplicationDefinition/WidgetSet/MapWidget/MapId");
					// More than one MapWidget MapId node yields null, and so does none.
					if (mapWidgetMapIdNodes.Count > 1)
					{
						return null;
					}
					if (!mapWidgetMapIdNodes.MoveNext())
					{
						return null;
					}
					string mapWidgetMapIdValue = mapWidgetMapIdNodes.Current.Value;
					// Finds the MapGroup whose id equals the widget's MapId and returns the first
					// non-empty Map/Extension/ResourceId under it.
					XPathNodeIterator mapIdNodes = navigator.Select("/ApplicationDefinition/MapSet/MapGroup[@id='" + mapWidgetMapIdValue + "']/child::Map/Extension/ResourceId");
					while (mapIdNodes.MoveNext())
					{
						string mapIdValue = mapIdNodes.Current.Value;
						if (!string.IsNullOrEmpty(mapIdValue))
						{
							return mapIdValue;
						}
					}
					return null;
				}
			}
		}

		// Load the Info of the Map
		private void FetchMapInfo(MgMapBase map, MapInfo info, string locale)
		{
			string wkt = map.GetMapSRS();

			// The SRS WKT decides the units. An empty one falls back to 1 meter per unit with the
			// localized meters label.
			if (!string.IsNullOrEmpty(wkt))
			{
				// Get scale factor
				// Creates the MgCoordinate Systems, and identifies the system of the current map
				var factory = new MgCoordinateSystemFactory();
				MgCoordinateSystem cords = factory.Create(wkt);
				info.MetersPerUnit = cords.ConvertCoordinateSystemUnitsToMeters(1);
				info.UnitsType = cords.GetUnits();

				cords.Dispose();
				factory.Dispose();
			}
			else
			{
				info.MetersPerUnit = 1;
				// The DISTANCEMETERS string is looked up for the locale under the localized-files
				// path set in MapInfos.
				info.UnitsType = MgLocalizer.GetString("DISTANCEMETERS", locale);
			}

			// Get Extends
			using (MgDisposableWrapper<MgEnvelope> extents = new MgDisposableWrapper<MgEnvelope>(map.MapExtent))
			using (MgDisposableWrapper<MgCoordinate> lowerLeft = new MgDisposableWrapper<MgCoordinate>(extents.MgObject.LowerLeftCoordinate))
			using (MgDisposableWrapper<MgCoordinate> upperRight = new MgDisposableWrapper<MgCoordinate>(extents.MgObject.UpperRightCoordinate))
				info.Extents = new double[] { lowerLeft.MgObject.X, lowerLeft.MgObject.Y, upperRight.MgObject.X, upperRight.MgObject.Y };

			// Get Background Color
			info.BgColor = map.GetBackgroundColor();
			// An eight-character color keeps its last six characters as a CSS hex value, so
			// "FF336699" becomes "#336699". Any other length becomes "white".
			if (info.BgColor.Length == 8)
			{
				info.BgColor = "#" + info.BgColor.Substring(2);
			}
			else
			{
				// We should avoid having a invalid Background Color in Map (Otherwise Browser will use Black as "Bg Color")
				info.BgColor = "white";
			}

			info.ScaleCreationCode = "";
			var finiteScales = new List<double>();
			for (int index = 0; index < map.GetFiniteDisplayScaleCount(); index++)
			{
				finiteScales.Add(map.GetFiniteDisplayScaleAt(index));
			}
			// Scales are sorted ascending and written as invariant-culture script assignments, so
			// 5000 and 1000 give "scales[0]=1000; scales[1]=5000; ".
			finiteScales.Sort();
			for (int index = 0; index < finiteScales.Count; index++)
			{
				info.ScaleCreationCode += string.Format(CultureInfo.InvariantCulture, "scales[{0}]={1}; ", index, finiteScales[index]);
			}
		}

		private static string GetNonRepetitionMapName(string oriName, ICollection<string> nameAlreadyUse)
		{
			int index = 0;
			// Tries the suffixes 0, 1, 2 and so on until a name is free. The "Map" prefix is
			// always added, so the result never equals oriName.
			while (true)
			{
				string name = "Map" + oriName + index;
				if (!nameAlreadyUse.Contains(name))
				{
					return name;
				}
				index++;
			}
		}

		// if fails, throws a  SessionExpired exception
		private MgSiteConnection GetConnection()
		{
			string configFilePath = this.Application.RootDirectory + "..\\webconfig.ini";
			// A missing session id becomes an empty string before connecting.
			string sessionId = this.Application.SharedValues.GetValue(SHARED_VALUE_MG_SESSION_ID) ?? "";
			return GetConnection(configFilePath, sessionId);
		}

		// if fails, throws a  SessionExpired exception
		private static MgSiteConnection GetConnection(string configFilePath, string sessionId)
		{
			MgUserInformation mgUser = null;
			MgSiteConnection mgConnection = null;
			try
			{
				// The web tier is initialized from the config file on every connection request,
				// before the session user is built.
				MapGuideApi.MgInitializeWebTier(configFilePath);
				mgUser = new MgUserInformation(sessionId);
				mgConnection = new MgSiteConnection();
				mgConnection.Open(mgUser);
				mgUser.Dispose();

				return mgConnection;
			}
			catch
			{
				// On any failure, whatever was created is disposed and the exception is rethrown
				// unchanged.
				if (mgConnection != null)
				{
					mgConnection.Dispose();
				}
				if (mgUser != null)
				{
					mgUser.Dispose();
				}
				throw;
			}
		}

		#region Statics; Logger; Members
		/// <summary>
		/// Shared-value key for the MapGuide session id, used both for connections and for session
		/// resource paths.
		/// </summary>
		private const string SHARED_VALUE_MG_SESSION_ID = "MgSessionId";
		/// <summary>
		/// Shared-value key for the current runtime map name, read by PreviewSwitchInternal.
		/// </summary>
		private const string SHARED_VALUE_MG_MAP_NAME = "MgMapName";
		/// <summary>
		/// Ids given to the main-map entry that is added when no display model lists the default
		/// map.
		/// </summary>
		private const string MAIN_MAP_DISPLAY_MODEL_ID = "MainDisplayModel";
		private const string MAIN_MAP_DISPLAY_MODEL_MAP_ID = "MainDisplayModelMap";

		private static readonly ILog logger = LogManager.GetLogger(typeof(MapInfoGetter));
		/// <summary>
		/// Holds the result of the first MapInfos call on this instance and is never cleared.
		/// </summary>
		private MapInfo[] mapInfoCache;
		#endregion
	}
}
