/*
 * Renders plot pages for a web front end and manages per-session redlining and filtered plot
 * layers on a MapGuide server. It asks the server for map images and composites them into one
 * page. One shared instance opens a site connection from the application's session id; the
 * redlining entry points reopen it on each call. While rendering, the code temporarily rewrites
 * layer filters, layer visibility and the map display DPI, and restores them in finally blocks.
 * GeneratePicture draws the main map, then the plot cover with a transparent background, then the
 * other plot maps; each image comes from GenerateMapPicture, which tiles RenderMap calls.
 * FilterLayers and RemoveLayerFilter work as a pair for one plot, because the second reads what
 * the first recorded.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Net;
using System.Reflection;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;
using OSGeo.MapGuide;
using Renritor.Collections.Generic;
using Renritor.Data;
using Renritor.Data.DAL;
using Renritor.Data.Provider;
using Renritor.Data.UnitSupport;
using Renritor.Display.Settings;
using Renritor.Forms;
using Renritor.Graphic;
using Renritor.Plot.Data;
using Renritor.Plot.Data.Model;
using Renritor.Plot.Web.DisplayModel;
using Renritor.Tools;
using log4net;

namespace Renritor.Plot.Web.Map
{
    using Exception = System.Exception; // System's, not the namespace Renritor.Exception
    using Application = Renritor.Forms.Application; // not the namespace Renritor.Plot.Web.Application
    using Renritor.Collections.Generic; // HashSet is the product's (its multi hash maps'), not System's
    /// <summary>
    /// Class WebPlotMapInterface
    /// </summary>
    public class WebPlotMapInterface
    {
        /// <summary>
        /// Logger named after this class. FilterLayer, UnfilterLayer and GenerateMapPicture write
        /// to it when a temporary file cannot be written, read or deleted.
        /// </summary>
        private static readonly ILog logger = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);

        #region Non-Static Variables

        /// <summary>
        /// Name of the redlining line string layer. The same string is the feature class name, the
        /// layer definition name and part of the feature source id, so InsertLineString can rebuild
        /// the source id from the layer name alone.
        /// </summary>
        private const string RedliningLineLayerName = "Redlining_Plot_LineStringLayer";
        /// <summary>
        /// Plays the same role as the line layer name, for the circle layer that marks the capture
        /// insertion point.
        /// </summary>
        private const string RedliningCircleLayerName = "Redlining_Plot_CircleLayer";

        /// <summary>
        /// Suffix that marks session copies of plot layers. IsFilteredLayer tests only this ending,
        /// so any layer whose name ends with it counts as a session copy and is removed by
        /// RemoveLayerFilter.
        /// </summary>
        private const string FilteredLayerNameSuffix = "__FILTERED__";

        /// <summary>
        /// Fallback spatial reference: a local non-earth system in meters, with X east and Y north.
        /// GetMapSRS uses it when a map carries no SRS of its own.
        /// </summary>
        private const string DEFAULT_MAP_SRS = @"LOCAL_CS[""Non-Earth (Meter)"",LOCAL_DATUM[""Local Datum"",0],UNIT[""Meter"", 1],AXIS[""X"",EAST],AXIS[""Y"",NORTH]]";

        /// <summary>
        /// Largest tile width, in pixels, that GenerateMapPicture asks RenderMap for in one call.
        /// Wider regions are split into columns of this width.
        /// </summary>
        private const int MAX_TILE_WIDTH = 1587;

        /// <summary>
        /// Largest tile height, in pixels, per RenderMap call. Taller regions are split into rows
        /// of this height.
        /// </summary>
        private const int MAX_TILE_HEIGHT = 2244;

        /// <summary>
        /// Fraction of the model width used as the radius of the insertion point circle. A model
        /// width of 200 gives a radius of 10.
        /// </summary>
        private const double CIRCLE_THICKNESS_PORCENTAGE = 0.05;

        /// <summary>
        /// Session id read from the application's shared values. It opens the site connection and
        /// is also sent in the map agent DPI requests.
        /// </summary>
        private readonly string mgSessionID;

        /// <summary>
        /// Built as the application root directory followed by ..\webconfig.ini, and passed to the
        /// web tier initialization in Initialize.
        /// </summary>
        private readonly string webConfigPath;
        /// <summary>
        /// Paths of the two layer definition templates. Only their first ResourceId and FeatureName
        /// elements are filled in when a redlining layer is created.
        /// </summary>
        private readonly string redliningLineStringPath;
        private readonly string redliningCirclePath;

        /// <summary>
        /// Upper-cased names of every plot feature class, label feature class and view. A layer
        /// belongs to the plot when its class name, with the schema prefix stripped and
        /// upper-cased, is in this list.
        /// </summary>
        private readonly List<string> plotFeatureClassNames;

        /// <summary>
        /// These three services are replaced by every Initialize call. All resource reads and
        /// writes, feature updates and renders in this class go through the current ones.
        /// </summary>
        private MgResourceService resourceService;
        private MgFeatureService featureService;
        private MgRenderingService renderingService;

        /// <summary>
        /// Style counter for redlining rules. RedliningMap replaces it with a fresh instance on
        /// each call; while it is null, UpdateLineStringStyle and UpdateCircleStyle return without
        /// changing anything.
        /// </summary>
        private LineStringStyle lineStyle;
        /// <summary>
        /// Set only when a redlining layer is created, and read only inside the same creation
        /// method.
        /// </summary>
        private MgResourceIdentifier lineLayerResourceID;
        private MgResourceIdentifier circleLayerResourceID;

        private readonly Application mApplication;
        /// <summary>
        /// Maps a display model to the name of the session map that renders it, falling back to a
        /// default name.
        /// </summary>
        private readonly DisplayModelSettings displayModelSettings;
        /// <summary>
        /// Per plot, the layers of its map that were already invisible when FilterLayers ran.
        /// RemoveLayerFilter reads this so those layers stay hidden.
        /// </summary>
        private readonly IDictionary<IPlot, ICollection<string>> mPlotOriginallyInvisibleLayers = new Dictionary<IPlot, ICollection<string>>();

        #endregion

        #region Static Variables

        /// <summary>
        /// The one shared instance. The application passed on the first Instance call fixes the
        /// session id and paths for all later callers.
        /// </summary>
        private static WebPlotMapInterface instance;

        #endregion

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the WebPlotMapInterface class.
        /// </summary>
        /// <param name="formsApplication">The forms application.</param>
        private WebPlotMapInterface(Application formsApplication)
        {
            mApplication = formsApplication;
            displayModelSettings = new DisplayModelSettings(formsApplication);
            // The session id must already be in the shared values, since Initialize opens the site
            // connection with it.
            mgSessionID = formsApplication.SharedValues.GetValue("MgSessionId");
            webConfigPath = formsApplication.RootDirectory + @"..\webconfig.ini";
            redliningLineStringPath = formsApplication.RootDirectory + @"RedliningLineString.xml";
            redliningCirclePath = formsApplication.RootDirectory + @"RedliningCircle.xml";

            // Feature class names are upper-cased with the invariant culture, while label class
            // and view names use the current culture. All lookups later compare against invariant
            // upper-case layer class names.
            plotFeatureClassNames = new List<string>();
            foreach (string featureClassName in DMConst.FeatureClassNames)
            {
                plotFeatureClassNames.Add(featureClassName.ToUpperInvariant());
            }
            foreach (string viewName in DMConst.LabelFeatureClassNames)
            {
                plotFeatureClassNames.Add(viewName.ToUpper());
            }
            foreach (string viewName in DMConst.ViewNames)
            {
                plotFeatureClassNames.Add(viewName.ToUpper());
            }

            // Initialize runs last because it needs the session id and paths set above, and
            // because CreateRedliningLayers reads the application's map names.
            Initialize();
        }

        #endregion

        #region Methods

        /// <summary>
        /// Opens a fresh site connection for the stored session and replaces the three services. It
        /// then makes sure every listed map holds both redlining layers. The redlining entry points
        /// call it again each time, so layers that went missing in between are created again.
        /// </summary>
        private void Initialize()
        {
            // The web tier must be initialized from the config file before any site connection can
            // be opened.
            MapGuideApi.MgInitializeWebTier(webConfigPath);
            MgUserInformation mgSessionInfo = new MgUserInformation(mgSessionID);
            MgSiteConnection mgSiteConnection = new MgSiteConnection();
            mgSiteConnection.Open(mgSessionInfo);

            //Create Resource Service
            resourceService = (MgResourceService)mgSiteConnection.CreateService(MgServiceType.ResourceService);

            // Create Feature Service
            featureService = (MgFeatureService)mgSiteConnection.CreateService(MgServiceType.FeatureService);

            // Create Rendering Service
            renderingService = (MgRenderingService)mgSiteConnection.CreateService(MgServiceType.RenderingService);

            // Runs after the services exist, because layer creation writes feature sources and
            // resources through them.
            CreateRedliningLayers();
        }

        /// <summary>
        /// Instances the specified form application.
        /// </summary>
        /// <param name="formsApplication">The forms application.</param>
        /// <returns></returns>
        public static WebPlotMapInterface Instance(Application formsApplication)
        {
            // Later calls return the existing instance and ignore their argument.
            if (instance == null)
            {
                instance = new WebPlotMapInterface(formsApplication);
            }

            return instance;
        }

        /// <summary>
        /// Redlings the map.
        /// </summary>
        /// <param name="digitizeInfo">The digitize info.</param>
        public void RedliningMap(string digitizeInfo, PlotCaptureInsertionPoint insertionPoint, double modelWidth)
        {
            // An empty digitize string draws nothing, not even the insertion circle.
            if (digitizeInfo.Length <= 0)
            {
                return;
            }

            // Reinitializing first ensures both redlining layers exist in every listed map before
            // any feature is inserted.
            Initialize();

            // A new style resets the rule counter to 0. In a single map with a line drawn, the
            // line gets StyleID 1 and the circle StyleID 2; with several maps the counter advances
            // once per map and feature.
            lineStyle = new LineStringStyle();

            // Draws a line only when the string describes a line string with at least two
            // vertices. The circle below is drawn in either case.
            ParseDigitizeInfo(digitizeInfo);

            // As a fraction of the model width
            double circleThickness = modelWidth * CIRCLE_THICKNESS_PORCENTAGE;
            // A model width of 200 draws a circle of radius 10 around the insertion point's world
            // coordinates.
            InsertCircle(insertionPoint.WorldX, insertionPoint.WorldY, circleThickness);
        }

        public void ClearRedlining()
        {
            // Initialize first recreates any missing redlining layers, so both lookups below find
            // a layer in each listed map.
            Initialize();
            // One pass per map name. Every feature on both redlining layers is deleted, and each
            // deletion saves the map.
            foreach (string mapName in AllMapNames)
            {
                MgMap map = new MgMap();
                map.Open(resourceService, mapName);
                MgLayer mgLineStringLayer = GetLayerByName(map, RedliningLineLayerName);
                MgLayer mgCircleLayer = GetLayerByName(map, RedliningCircleLayerName);
                RemoveAllFeaturesOnRedliningLayer(map, mgLineStringLayer);
                RemoveAllFeaturesOnRedliningLayer(map, mgCircleLayer);
                map.Dispose();
            }
        }

        /// <summary>
        /// Passes no map agent URL and no DPI, so the server maps keep their display DPI and the
        /// bitmaps keep the default resolution.
        /// </summary>
        public Bitmap GeneratePicture(IPlot plot, Size canvasSize)
        {
            return GeneratePicture(plot, canvasSize, null, null);
        }

        /// <summary>
        /// Composes the plot page on a canvas of the given size, in this order: white fill, main
        /// map, plot cover rendered with a transparent background, then every other plot map on
        /// top. All parts share one scale, factor, in model units per pixel. When both dpi and
        /// mapAgentUrl are given, the server maps are switched to that DPI while rendering and
        /// switched back afterwards. The caller owns the returned bitmap.
        /// </summary>
        public Bitmap GeneratePicture(IPlot plot, Size canvasSize, string mapAgentUrl, int? dpi)
        {
            TBConnection connection = plot.Connection.Document.Connection;
            MeasuringUnit modelUnit = connection.GetUnit(MeasuringUnitType.Length);
            Polygon plotCover = ((IPlotBase)plot).PaperCover;
            double coverRotationRadiansCCW = 0;
            // For a rotated plot, the paper cover is turned back by the rotation about the
            // insertion point. The bounds used below then describe an axis-aligned page.
            if (((IPlotBase)plot).Rotation != 0)
            {
                coverRotationRadiansCCW = Conversion.FromUnitToUnit(((IPlotBase)plot).Rotation, modelUnit, MeasuringUnit.Radian);
                plotCover = GeomUtils.Rotate(((IPlotBase)plot).InsertionPoint, ((IPlotBase)plot).PaperCover, -coverRotationRadiansCCW);
            }

            // Model units per pixel. A cover 400 units wide on an 800 pixel canvas gives 0.5, so
            // each unit spans two pixels.
            double factor = plotCover.Bounds.Width / canvasSize.Width;

            // FIDs of all plot maps, used by the filters of classes whose rows belong to plot maps
            // rather than to the plot itself.
            List<long> plotMapFIDs = new List<long>();
            foreach (IPlotMap plotMap in ((IPlotBase)plot).Maps)
            {
                plotMapFIDs.Add(plotMap.Feature.FID);
            }

            Bitmap picture = new Bitmap(canvasSize.Width, canvasSize.Height);
            // Without a dpi the canvas keeps the default Bitmap resolution. The same dpi goes to
            // every bitmap made below, because DrawImage at a point sizes an image by its
            // resolution; matching resolutions keep pixel sizes intact.
            if (dpi.HasValue)
                // ReSharper disable AssignNullToNotNullAttribute
                picture.SetResolution(dpi.Value, dpi.Value);
                // ReSharper restore AssignNullToNotNullAttribute
            using (Graphics g = Graphics.FromImage(picture))
            {
                // The white fill shows through the transparent areas of the cover and of maps
                // whose background is not opaque.
                g.FillRectangle(Brushes.White, new Rectangle(0, 0, canvasSize.Width, canvasSize.Height));

                // First plot the main map
                if (((IPlotBase)plot).MainMap != null && ((IPlotBase)plot).MainMap.DisplayModel != null)
                {
                    // The main map is drawn first so that the transparent cover drawn next lies
                    // over it.
                    using (Bitmap mapBitmap = PlotPlotMap(plot, ((IPlotBase)plot).MainMap, coverRotationRadiansCCW, factor, modelUnit, dpi, mapAgentUrl))
                    {
                        Polygon mainMapCorner = GeomUtils.Rotate(((IPlotBase)plot).InsertionPoint, ((IPlotBase)plot).MainMap.PlotCapture, -coverRotationRadiansCCW);
                        // Pixel offsets from the cover's top-left corner. X comes from the minimum
                        // X difference and y from the maximum Y difference, because image rows
                        // grow downward while model Y grows upward. With factor 0.5, a map whose
                        // MinX is 100 units right of the cover's lands at x = 200.
                        g.DrawImage(mapBitmap, (int)((mainMapCorner.Bounds.MinX - plotCover.Bounds.MinX) / factor), (int)((plotCover.Bounds.MaxY - mainMapCorner.Bounds.MaxY) / factor));
                    }
                }

                // Then the plot cover
                MgMap mgPlotCoverMap = new MgMap();
                // The cover map is chosen by the plot's own display model, or by a default map
                // name when the settings have none.
                mgPlotCoverMap.Open(resourceService, displayModelSettings.MapNameForPlotDisplayModelOrDefault(((IPlotBase)plot).DisplayModel));

                // The selection is bound to the map object opened here, and it stays in use even
                // if the map is reopened below.
                MgSelection mgSelection = new MgSelection(mgPlotCoverMap);

                // ProcessLayersInPlot fills these, and RestoreLayersInPlot reads them back in the
                // finally block. They hold the names of non-plot layers that were already hidden
                // and the filters that plot layers had before they were changed.
                HashSet<string> plotLayers = new HashSet<string>();
                Dictionary<string, string> originalFilters = new Dictionary<string, string>();
                Dictionary<MgMap, int> originalDPIs = new Dictionary<MgMap, int>();

                // DPI can be changed only through the map agent URL. Without one, the dpi argument
                // still sets bitmap resolutions, but the server map keeps its own DPI.
                bool changeMapDpi = !string.IsNullOrEmpty(mapAgentUrl);

                try
                {
                    if (dpi.HasValue)
                    {
                        if (changeMapDpi)
                        {
                            ChangeMapDpi(mapAgentUrl, mgPlotCoverMap, dpi.Value, originalDPIs);

                            // ChangeMapDpi sends the change to the server, but this local map
                            // object can still report the old DPI. The map is then reopened by
                            // name, and the recorded original DPI is moved to the new object,
                            // because RestoreMapDpi looks it up by that object.
                            if (mgPlotCoverMap.DisplayDpi != dpi.Value)
                            {
                                // Don't know why but map is not refreshed with dpi change, must get the map object freshly
                                string name = mgPlotCoverMap.Name;
                                MgMap previousMap = mgPlotCoverMap;
                                mgPlotCoverMap = new MgMap();
                                mgPlotCoverMap.Open(resourceService, name);
                                if (originalDPIs.ContainsKey(previousMap))
                                {
                                    originalDPIs[mgPlotCoverMap] = originalDPIs[previousMap];
                                    originalDPIs.Remove(previousMap);
                                }
                            }
                        }
                    }

                    // Narrows every plot layer of the cover map to this plot's rows and hides
                    // every other layer, so the cover shows only this plot's page items.
                    ProcessLayersInPlot(mgPlotCoverMap, plot, plotMapFIDs, plotLayers, originalFilters);

                    double pictureFactor = factor;
                    double pictureRotationRadiansCCW = coverRotationRadiansCCW;
                    // The cover is rendered from the paper cover polygon at the canvas factor,
                    // with a fully transparent background so the main map below stays visible.
                    using (Bitmap coverBitmap = GenerateMapPicture(mgPlotCoverMap, mgSelection, ((IPlotBase) plot).PaperCover,
                                           pictureFactor, canvasSize, pictureRotationRadiansCCW, Color.FromArgb(0x0, 0xFF, 0xFF, 0xFF), dpi))
                    {
                        g.DrawImage(coverBitmap, 0, 0);
                    }
                }
                finally
                {
                    // Restoring in finally puts the server map's DPI, filters and visibility back
                    // even when rendering throws. DPI is restored first, then the layers.
                    if (changeMapDpi)
                    {
                        RestoreMapDpi(mgPlotCoverMap, mapAgentUrl, originalDPIs);
                    }

                    RestoreLayersInPlot(mgPlotCoverMap, plotLayers, originalFilters);
                }

                // Last we'll plot the plot maps
                foreach (IPlotMap plotMap in ((IPlotBase)plot).Maps)
                {
                    // Draws every plot map except the main one, which is already drawn. With no
                    // main map, all plot maps are drawn here, above the cover.
                    if (((IPlotBase)plot).MainMap == null || plotMap.Feature.FID != ((IPlotBase)plot).MainMap.Feature.FID)
                    {
                        using (Bitmap mapBitmap = PlotPlotMap(plot, plotMap, coverRotationRadiansCCW, factor, modelUnit, dpi, mapAgentUrl))
                        {
                            Polygon mainMapCorner = GeomUtils.Rotate(((IPlotBase)plot).InsertionPoint, plotMap.PlotCapture, -coverRotationRadiansCCW);
                            g.DrawImage(mapBitmap, (int)((mainMapCorner.Bounds.MinX - plotCover.Bounds.MinX) / factor), (int)((plotCover.Bounds.MaxY - mainMapCorner.Bounds.MaxY) / factor));
                        }
                    }
                }
            }
            return picture;
        }

        #region Image generation

        /// <summary>
        /// Renders one plot map to a bitmap whose pixel size is its capture rectangle divided by
        /// factor. The world area is built from the world capture point, scaled by the ratio of the
        /// map scale to the plot scale, and turned by the map's orientation. Plot layers are hidden
        /// during rendering. DPI and visibility are restored and the map is disposed in finally;
        /// the caller owns the bitmap.
        /// </summary>
        private Bitmap PlotPlotMap(IPlotBase plot, IPlotMap plotMap, double coverRotationRadiansCCW, double factor, MeasuringUnit documentRotationUnit, int? dpi, string mapAgentUrl)
        {
            // The map container for the plot map
            MgMap mgMap = new MgMap();
            // The map's own display model picks its session map, which can differ from the
            // cover's.
            mgMap.Open(resourceService, displayModelSettings.MapNameForPlotDisplayModelOrDefault(plotMap.DisplayModel));
            MgSelection mgSelection = new MgSelection(mgMap);

            // The rectangle, in the 0 angle rotation document coordinates, that represents the plot map
            Polygon plotMapRectangle = GeomUtils.Rotate(plot.InsertionPoint, plotMap.PlotCapture, -coverRotationRadiansCCW);
            Size mapImageSize = new Size(
                (int)(plotMapRectangle.Bounds.Width / factor),
                (int)(plotMapRectangle.Bounds.Height / factor));

            // The plot maps have orientation (in reference to it's WorldCapture)
            double plotMapRotationRadiansCCW = Conversion.FromUnitToUnit(plotMap.Orientation, documentRotationUnit, MeasuringUnit.Radian);

            // The scale ratio between the map and it's cover zoom
            Scale mapScale = plotMap.PlotMapScale;
            // Ratio of scale denominators. A map at 1:5000 on a plot at 1:1000 gives 5, so a
            // capture 40 units wide shows 200 world units in the same number of pixels.
            double factorMultiplier = mapScale.NormalizedDenominator / plot.PlotScale.NormalizedDenominator;

            // The size and location of the map in document measuring units considering the plot's scale
            Polygon mapRectangle = GeomUtils.BuildPolygon(plotMap.WorldCapture, plotMapRectangle.Bounds.Width * factorMultiplier, plotMapRectangle.Bounds.Height * factorMultiplier);
            // The world rectangle is rotated by the map orientation about the world capture point.
            // GenerateMapPicture then renders that turned area's bounds and rotates the image by
            // the same angle.
            mapRectangle = GeomUtils.Rotate(plotMap.WorldCapture, mapRectangle, plotMapRotationRadiansCCW);

            HashSet<string> unprintableLayers = new HashSet<string>();
            bool changeMapDpi = !string.IsNullOrEmpty(mapAgentUrl);
            Dictionary<MgMap, int> originalDPIs = new Dictionary<MgMap, int>();
            try
            {
                if (dpi.HasValue)
                {
                    if (changeMapDpi)
                    {
                        // The DPI change and the reopen below follow the same steps as for the
                        // cover map in GeneratePicture.
                        ChangeMapDpi(mapAgentUrl, mgMap, dpi.Value, originalDPIs);

                        if (mgMap.DisplayDpi != dpi.Value)
                        {
                            // Don't know why but map is not refreshed with dpi change, must get the map object freshly
                            string name = mgMap.Name;
                            MgMap previousMap = mgMap;
                            mgMap = new MgMap();
                            mgMap.Open(resourceService, name);
                            if (originalDPIs.ContainsKey(previousMap))
                            {
                                originalDPIs[mgMap] = originalDPIs[previousMap];
                                originalDPIs.Remove(previousMap);
                            }
                        }
                    }
                }

                // Hide plot layers in the map
                HidePlotLayers(mgMap, unprintableLayers);

                // A background flagged as not opaque keeps its RGB values but gets alpha 0. A null
                // flag or true keeps the color unchanged, alpha included.
                Color mapBackgroundColor = plotMap.BackgroundColor;
                return GenerateMapPicture(mgMap, mgSelection, mapRectangle,
                    factor * factorMultiplier, mapImageSize, plotMapRotationRadiansCCW,
                    (plotMap.IsBackgroundOpaque.HasValue && !(bool)plotMap.IsBackgroundOpaque)
                        ? Color.FromArgb(0x0, mapBackgroundColor.R, mapBackgroundColor.G, mapBackgroundColor.B)
                        : mapBackgroundColor, dpi);
            }
            finally
            {
                if (changeMapDpi)
                {
                    RestoreMapDpi(mgMap, mapAgentUrl, originalDPIs);
                }

                // Show plot layers in the map
                ShowPlotLayers(mgMap, unprintableLayers);

                // The map object is disposed only after visibility has been restored through it.
                mgMap.Dispose();
            }
        }

        #endregion Image generation

        #region Session layers

        /// <summary>
        /// Prepares a plot's map for display. Session copies of the cover map's plot layers, and of
        /// the plot map's label layers, are placed on top of the plot map. The copies get filters
        /// that keep only this plot's rows, and the original plot layers are hidden. The names of
        /// originals that were already hidden are stored per plot for RemoveLayerFilter.
        /// </summary>
        internal void FilterLayers(IPlot plot)
        {
            MgMap mgPlotCoverMap = new MgMap();
            mgPlotCoverMap.Open(resourceService, displayModelSettings.MapNameForPlotDisplayModelOrDefault(plot.DisplayModel));
            
            MgMap mgPlotMap;
            // Without a main map, the cover map itself receives the session copies, so one object
            // is both source and target.
            if (plot.MainMap == null)
            {
                mgPlotMap = mgPlotCoverMap;
            }
            else
            {
                mgPlotMap = new MgMap();
                mgPlotMap.Open(resourceService, displayModelSettings.MapNameForPlotDisplayModelOrDefault(plot.MainMap.DisplayModel));
            }
            
            CreateFilteredLayers(mgPlotMap, mgPlotCoverMap);
            List<long> plotMapFIDs = new List<long>();
            foreach (IPlotMap plotMap in plot.Maps)
            {
                plotMapFIDs.Add(plotMap.Feature.FID);
            }

            List<MgLayerBase> mgLayers = new List<MgLayerBase>();
            // The list is taken after CreateFilteredLayers, so it includes the session copies just
            // added.
            mgLayers.AddRange(mgPlotMap.GetLayers());

            ICollection<string> originallyInvisibleLayers = new HashSet<string>();
            // Replaces any set stored for this plot by an earlier call.
            mPlotOriginallyInvisibleLayers[plot] = originallyInvisibleLayers;

            IDictionary<string, string> originalFilters = new Dictionary<string, string>();
            foreach (MgLayerBase mgLayer in mgLayers)
            {
                // Class names are compared without their schema prefix: "Schema:PLT_PLOT" gives
                // "PLT_PLOT". A name without a colon is kept whole, because IndexOf returns -1.
                string featureClassName = mgLayer.FeatureClassName.Substring(mgLayer.FeatureClassName.IndexOf(":") + 1).ToUpperInvariant();
                // Original plot layers are hidden here, while their session copies, recognized by
                // the name suffix, get the plot filter. Layers of other classes are not touched.
                if (!IsFilteredLayer(mgLayer) && plotFeatureClassNames.Contains(featureClassName))
                {
                    if (!mgLayer.Visible)
                    {
                        // Record the initial layer state: if it isn't visible,
                        // it won't be after applying a filter and there is no
                        // need to make it visible at the end. 
                        originallyInvisibleLayers.Add(mgLayer.Name);
                    }
                    else
                    {
                        mgLayer.Visible = false;
                    }
                }
                else if (plotFeatureClassNames.Contains(featureClassName))
                {
                    // The copy's layer definition is a separate session resource, so rewriting its
                    // filter leaves the source layer's definition unchanged. The original filters
                    // collected here are dropped when this method returns.
                    FilterLayer(mgLayer, GetPlotFeatureFilter(featureClassName, plot, plotMapFIDs), originalFilters);
                }
            }
            // Saving stores the changed visibility and the new layer order in the session map.
            mgPlotMap.Save();
            mgPlotMap.Dispose();
        }

        /// <summary>
        /// Undoes FilterLayers for the same plot. Session copies are removed from the map, and
        /// every other layer, plot or not, is made visible unless it was recorded as already
        /// hidden. A plot never passed to FilterLayers is treated as having no hidden layers.
        /// </summary>
        internal void RemoveLayerFilter(IPlot plot)
        {
            MgMap mgMap = new MgMap();
            // Opens the same map FilterLayers changed: the main map's session map if there is one,
            // otherwise the cover's.
            mgMap.Open(resourceService, displayModelSettings.MapNameForPlotDisplayModelOrDefault(plot.MainMap == null ? plot.DisplayModel : plot.MainMap.DisplayModel));

            List<MgLayerBase> mgLayers = new List<MgLayerBase>();
            MgLayerCollection layerCollection = mgMap.GetLayers();
            mgLayers.AddRange(layerCollection);

            // When no record exists, an empty array is used, so the Contains checks below never
            // match.
            ICollection<string> originallyInvisibleLayers = mPlotOriginallyInvisibleLayers.ContainsKey(plot) ? mPlotOriginallyInvisibleLayers[plot] : new string[]{};
            // The record is dropped only when it holds names. An empty set stays in the dictionary
            // until the plot is filtered again.
            if (originallyInvisibleLayers.Count != 0)
            {
                // Release memory
                mPlotOriginallyInvisibleLayers.Remove(plot);
            }

            foreach (MgLayer layer in mgLayers)
            {
                // Removing layers from the collection during the loop is possible because the loop
                // walks the separate list copied above.
                if (IsFilteredLayer(layer))
                {
                    // The session filtered layers must be removed
                    layerCollection.Remove(layer);
                }
                else if(!originallyInvisibleLayers.Contains(layer.Name))
                {
                    // Restore the layer state
                    layer.Visible = true;
                }
            }

            mgMap.Save();
        }

        /// <summary>
        /// Builds session copies of plotBaseMap's plot class layers and of map's label layers, then
        /// inserts them at the top of map in the order they were found. Layers that are already
        /// filtered copies are not copied again. A copy whose name is already in map is not
        /// inserted.
        /// </summary>
        private void CreateFilteredLayers(MgMap map, MgMapBase plotBaseMap)
        {
            List<MgLayer> filteredLayers = new List<MgLayer>();

            foreach (MgLayer mgLayer in plotBaseMap.GetLayers())
            {
                string featureClassName = mgLayer.FeatureClassName.Substring(mgLayer.FeatureClassName.IndexOf(":") + 1).ToUpperInvariant();
                if (!IsFilteredLayer(mgLayer) && plotFeatureClassNames.Contains(featureClassName))
                {
                    filteredLayers.Add(CreateSessionLayer(map, mgLayer));
                }
            }

            // Label layers get a session copy as well
            foreach (MgLayer mgLabelLayer in map.GetLayers())
            {
                if (!IsFilteredLayer(mgLabelLayer) && IsLabelLayer(mgLabelLayer))
                {
                    filteredLayers.Add(CreateSessionLayer(map, mgLabelLayer));
                }
            }

            // Insert the new layers at the top
            filteredLayers.Reverse();
            foreach (MgLayer layerToInsert in filteredLayers)
            {
                MgLayerCollection mgMapLayers = map.GetLayers();
                if (!mgMapLayers.Contains(layerToInsert.Name))
                {
                    mgMapLayers.Insert(0, layerToInsert);
                }
            }

            // Saving makes the new layers part of the stored session map.
            map.Save();
        }

        /// <summary>
        /// Determines whether the specified layer is a filtered session layer.
        /// </summary>
        /// <param name="layer">The layer.</param>
        /// <returns>
        /// 	<c>true</c> if the layer is a filtered layer; otherwise, <c>false</c>.
        /// </returns>
        private static bool IsFilteredLayer(MgLayerBase layer)
        {
            // Only the name suffix decides; the layer's feature class plays no part here.
            return layer.Name.EndsWith(FilteredLayerNameSuffix);
        }

        /// <summary>
        /// Determines whether the specified layer is a label layer.
        /// </summary>
        /// <param name="layer">The layer.</param>
        /// <returns>
        /// 	<c>true</c> if the layer is a label layer; otherwise, <c>false</c>.
        /// </returns>
        private static bool IsLabelLayer(MgLayerBase layer)
        {
            // Any feature class whose upper-cased name ends in _TBL counts, with the schema prefix
            // still attached.
            return layer.FeatureClassName.ToUpperInvariant().EndsWith("_TBL");
        }

        /// <summary>
        /// Copies the source layer's definition content to a new session resource named by
        /// GetFilteredLayerName and wraps it in a new layer. Later filter edits therefore touch
        /// only the copy.
        /// </summary>
        private MgLayer CreateSessionLayer(MgMapBase map, MgLayerBase sourceLayer)
        {
            MgResourceIdentifier sessionLayerID = new MgResourceIdentifier(GetFilteredLayerName(map, sourceLayer));

            // Set Resource
            resourceService.SetResource(sessionLayerID, resourceService.GetResourceContent(sourceLayer.LayerDefinition), null);
            MgLayer sessionLayer = new MgLayer(sessionLayerID, resourceService);
            // New session copies start with the visibility of their source layer.
            sessionLayer.Visible = sourceLayer.Visible;

            return sessionLayer;
        }

        private static string GetFilteredLayerName(MgMapBase map, MgLayerBase sourceLayer)
        {
            // The id has the form Session:<session>//<layer name>__FILTERED__.LayerDefinition. A
            // layer named Roads gets a definition called Roads__FILTERED__ in the map's session
            // repository.
            return string.Format("Session:{0}//{1}{2}.LayerDefinition", map.SessionId, sourceLayer.Name, FilteredLayerNameSuffix);
        }

        #endregion Session layers

        #region Redlining

        /// <summary>
        /// Map names come from the shared value MapInfoAllMapsName, split on dots, so "MapA.MapB"
        /// yields two names. A missing or empty value yields no names, and then the redlining
        /// methods touch no map.
        /// </summary>
        private string[] AllMapNames
        {
            get
            {
                string mapInfoAllMapsName = string.Empty;
                if (mApplication.SharedValues.ContainsKey("MapInfoAllMapsName"))
                {
                    mapInfoAllMapsName = mApplication.SharedValues.GetValue("MapInfoAllMapsName");
                }

                if (!string.IsNullOrEmpty(mapInfoAllMapsName))
                {
                    return mapInfoAllMapsName.Split(new[] { '.' });
                }

                return new string[] {};
            }
        }

        /// <summary>
        /// Linear search by exact, case-sensitive name. Items that are not MgLayer are skipped, and
        /// null means no layer has that name.
        /// </summary>
        private static MgLayer GetLayerByName(MgMapBase map, string layerName)
        {
            // Get Layer Collection
            for (int i = 0; i < map.GetLayers().GetCount(); i++)
            {
                MgLayer layer = map.GetLayers().GetItem(i) as MgLayer;
                if (layer != null && String.Compare(layer.GetName(), layerName, false) == 0)
                {
                    return layer;
                }
            }
            return null;
        }

        private static string GetMapSRS(MgMapBase map)
        {
            string srs = map.MapSRS;
            if (!string.IsNullOrEmpty(srs))
            {
                return srs;
            }
            return DEFAULT_MAP_SRS;
        }

        /// <summary>
        /// For each listed map, reuses a redlining layer already present, or else creates its
        /// feature source and layer definition, then puts any missing layer at the top. The circle
        /// is inserted after the line, so it ends up above the line layer.
        /// </summary>
        private void CreateRedliningLayers()
        {
            foreach (string mapName in AllMapNames)
            {
                // Open map from MapName
                MgMap map = new MgMap();
                map.Open(resourceService, mapName);

                // Insert line string layer
                MgLayer mgLineStringLayer = GetLayerByName(map, RedliningLineLayerName)
                                            ?? CreateRedliningLineLayer(map);

                // Insert the layer
                MgLayerCollection mapLayers = map.GetLayers();
                // A layer found by name is already in the map and is not inserted twice. Only
                // newly created layers pass this check.
                if (!mapLayers.Contains(mgLineStringLayer))
                {
                    map.GetLayers().Insert(0, mgLineStringLayer);
                }

                // Insert circle layer
                MgLayer mgCircleLayer = GetLayerByName(map, RedliningCircleLayerName)
                                        ?? CreateRedliningCircleLayer(map);

                // Uses the same collection fetched above, so a circle layer found by name is
                // detected in the same way.
                if (!mapLayers.Contains(mgCircleLayer))
                {
                    map.GetLayers().Insert(0, mgCircleLayer);
                }

                //Save your changes by calling Save()
                map.Save();
                // Saving stores the inserted layers in the session map before the map object is
                // disposed.
                map.Dispose();
            }
        }

        private MgLayer CreateRedliningLineLayer(MgMapBase map)
        {
            lineLayerResourceID =
                new MgResourceIdentifier("Session:" + map.GetSessionId() + "//" + RedliningLineLayerName + ".FeatureSource");

            // Create Coordinate System Factory
            MgCoordinateSystemFactory myCSFactory = new MgCoordinateSystemFactory();

            // Convert on the fly
            string srs = GetMapSRS(map);
            // The coordinate system's code becomes both the geometry's spatial context and the SDF
            // coordinate system, so redlining coordinates are stored in map units.
            MgCoordinateSystem crs = myCSFactory.Create(srs);

            // Create Class Definition
            MgClassDefinition mgClassDefinition = new MgClassDefinition();

            mgClassDefinition.SetName(RedliningLineLayerName);

            // Get Properties Collection
            MgPropertyDefinitionCollection mgPropertyDefinitionCollection = mgClassDefinition.GetProperties();

            // Create Data Property
            MgDataPropertyDefinition mgID = new MgDataPropertyDefinition("id");

            // Set Data Type
            mgID.SetDataType(MgPropertyType.Int32);

            // Set Read only
            mgID.SetReadOnly(true);

            // Set Nullable
            mgID.SetNullable(false);

            // Set Auto generation
            mgID.SetAutoGeneration(true);

            // Add to properties collection
            mgPropertyDefinitionCollection.Add(mgID);

            // Repeat for Name
            MgDataPropertyDefinition mgName = new MgDataPropertyDefinition("Text");
            mgName.SetDataType(MgPropertyType.String);
            mgName.SetLength(512);
            mgName.SetNullable(true);
            mgPropertyDefinitionCollection.Add(mgName);

            // Style ID
            MgDataPropertyDefinition mgStyleID = new MgDataPropertyDefinition("StyleID");
            mgStyleID.SetDataType(MgPropertyType.Int32);
            mgStyleID.SetNullable(false);
            mgPropertyDefinitionCollection.Add(mgStyleID);

            // Create Geometric Property
            MgGeometricPropertyDefinition mgLocation = new MgGeometricPropertyDefinition("Location");

            // Set Geometry Types.
            mgLocation.SetGeometryTypes(MgFeatureGeometricType.Curve);

            // No Z values
            mgLocation.SetHasElevation(false);

            // No M values
            mgLocation.SetHasMeasure(false);

            // Not Read only
            mgLocation.SetReadOnly(false);

            // Set Spatial Context Assoc
            mgLocation.SetSpatialContextAssociation(crs.CsCode);

            // Add to properties collection
            mgPropertyDefinitionCollection.Add(mgLocation);

            // Add to Identity Property Collection
            MgPropertyDefinitionCollection mgIdentityPropertyDefinitionCollection = mgClassDefinition.GetIdentityProperties();
            mgIdentityPropertyDefinitionCollection.Add(mgID);

            // Set Default Geometry Property
            mgClassDefinition.SetDefaultGeometryPropertyName("Location");

            // Step 5: Create Feature Schema
            MgFeatureSchema mgFeatureSchema = new MgFeatureSchema();

            // The schema name is fixed, so every map's line source has the same schema and class.
            mgFeatureSchema.SetName("Redlining_Plot_LineStringLayerSchema");

            // Add a class to the Collection.
            mgFeatureSchema.GetClasses().Add(mgClassDefinition);

            // Step 6: Create the SDF file and apply the Feature Schema
            // Create MgCreateSdfParams
            MgCreateSdfParams mgCreateSdfParams = new MgCreateSdfParams(crs.CsCode, srs, mgFeatureSchema);

            // Call CreateFeatureSource method of MgFeatureService
            featureService.CreateFeatureSource(lineLayerResourceID, mgCreateSdfParams);

            // Step 7: Create a Layer Definition

            // Create an XML document
            XmlDocument doc = new XmlDocument();

            // White space is not preserved
            doc.PreserveWhitespace = false;

            // Load the XML document from the template file
            doc.Load(redliningLineStringPath);

            // Change the Feature Source ID
            XmlNode resID = doc.GetElementsByTagName("ResourceId").Item(0);
            // The feature source id is appended as a text node to the first ResourceId element.
            // The template's element is therefore expected to have no text of its own.
            XmlNode resIDValue = doc.CreateTextNode(lineLayerResourceID.ToString());
            resID.AppendChild(resIDValue);

            // Change the Feature Class Name
            XmlNode name = doc.GetElementsByTagName("FeatureName").Item(0);
            // The feature name must equal the class name defined above for the layer to read this
            // source's features.
            name.InnerText = RedliningLineLayerName;

            // Remove the byte order mark 
            MemoryStream memStream = new MemoryStream();

            // Save the xml to memory
            doc.Save(memStream);

            // Get the byte array
            byte[] bytes = memStream.ToArray();

            // Careful - if you don't have that byte order mark, File.OpenText wants to default to ANSI
            Encoding encoding = Encoding.UTF8;
            // The saved stream is decoded as UTF-8 so that its leading character, the mark written
            // by Save, can be skipped. The string is then re-encoded starting at index 1.
            string outputString = new string(encoding.GetChars(bytes));

            // Output the result to a new byte array
            bytes = new byte[outputString.Length - 1];
            encoding.GetBytes(outputString, 1, outputString.Length - 1, bytes, 0);

            // Create a layer from the layer resource
            MgByteSource source = new MgByteSource(bytes, bytes.Length);
            // Tells the resource service the bytes are XML content.
            source.SetMimeType("text/xml");

            // The layer definition lives in the map's own session, beside the feature source it
            // reads.
            MgResourceIdentifier lineStringResID =
                new MgResourceIdentifier(string.Format("Session:{0}//{1}.LayerDefinition", map.GetSessionId(), RedliningLineLayerName));

            // step 9: Add to resource using the setResource method of MgrResourceService
            resourceService.SetResource(lineStringResID, source.GetReader(), null);

            // Finally create a layer and add it to the map
            MgLayer lineStringLayer = new MgLayer(lineStringResID, resourceService);

            // GetLayerByName searches for the name set here, and InsertLineString rebuilds the
            // feature source id from it.
            lineStringLayer.SetName(RedliningLineLayerName);
            lineStringLayer.SetLegendLabel("Redlining Line String");
            // The layer is left out of the legend but stays selectable.
            lineStringLayer.SetDisplayInLegend(false);
            lineStringLayer.SetSelectable(true);

            return lineStringLayer;
        }

        /// <summary>
        /// Builds the layer the same way as the line layer, with the circle template and a geometry
        /// that accepts curves and solids. InsertCircle writes a closed curve string into it.
        /// </summary>
        private MgLayer CreateRedliningCircleLayer(MgMapBase map)
        {
            circleLayerResourceID = new MgResourceIdentifier("Session:"
                                                             + map.GetSessionId() + "//" + RedliningCircleLayerName + ".FeatureSource");

            // step 1: Create Coordinate System Factory
            MgCoordinateSystemFactory myCSFactory = new MgCoordinateSystemFactory();

            // Convert on the fly
            string srs = GetMapSRS(map);
            MgCoordinateSystem crs = myCSFactory.Create(srs);

            // step 2: Create Class Definition
            MgClassDefinition mgClassDefinition = new MgClassDefinition();

            // Set the class definition name.
            mgClassDefinition.SetName(RedliningCircleLayerName);

            // Get Properties Collection
            MgPropertyDefinitionCollection mgPropertyDefinitionCollection = mgClassDefinition.GetProperties();

            // Create Data Property
            MgDataPropertyDefinition mgID = new MgDataPropertyDefinition("id");

            // Set Data Type
            mgID.SetDataType(MgPropertyType.Int32);

            // Set Read only
            mgID.SetReadOnly(true);

            // Set Nullable
            mgID.SetNullable(false);

            // Set Auto generation
            mgID.SetAutoGeneration(true);

            // Add to properties collection
            mgPropertyDefinitionCollection.Add(mgID);

            // Repeat for Name
            MgDataPropertyDefinition mgName = new MgDataPropertyDefinition("Text");
            mgName.SetDataType(MgPropertyType.String);
            mgName.SetLength(512);
            mgName.SetNullable(true);
            mgPropertyDefinitionCollection.Add(mgName);

            // Style ID
            MgDataPropertyDefinition mgStyleID = new MgDataPropertyDefinition("StyleID");
            mgStyleID.SetDataType(MgPropertyType.Int32);
            mgStyleID.SetNullable(false);
            mgPropertyDefinitionCollection.Add(mgStyleID);

            // Create Geometric Property
            MgGeometricPropertyDefinition mgLocation = new MgGeometricPropertyDefinition("Location");

            // Set Geometry Types.
            mgLocation.SetGeometryTypes(MgFeatureGeometricType.Curve | MgFeatureGeometricType.Solid);

            // No Z values
            mgLocation.SetHasElevation(false);

            // No M values
            mgLocation.SetHasMeasure(false);

            // Not Read only
            mgLocation.SetReadOnly(false);

            // Set Spatial Context Assoc
            mgLocation.SetSpatialContextAssociation(crs.CsCode);

            // Add to properties collection
            mgPropertyDefinitionCollection.Add(mgLocation);

            // Add to Identity Property Collection
            MgPropertyDefinitionCollection mgIdentityPropertyDefinitionCollection = mgClassDefinition.GetIdentityProperties();
            mgIdentityPropertyDefinitionCollection.Add(mgID);

            // Set Default Geometry Property
            mgClassDefinition.SetDefaultGeometryPropertyName("Location");

            // step 5: Create Feature Schema
            MgFeatureSchema mgFeatureSchema = new MgFeatureSchema();

            mgFeatureSchema.SetName("Redlining_Plot_CircleLayerSchema");

            // Add a class to the Collection.
            mgFeatureSchema.GetClasses().Add(mgClassDefinition);

            // step 6: Create the SDF file and apply the Feature Schema
            // Create MgCreateSdfParams
            MgCreateSdfParams mgCreateSdfParams = new MgCreateSdfParams(crs.CsCode, srs, mgFeatureSchema);

            // Call CreateFeatureSource method of MgFeatureService
            featureService.CreateFeatureSource(circleLayerResourceID, mgCreateSdfParams);

            // Step 7: Create a Layer Definition

            // Create an XML document
            XmlDocument doc = new XmlDocument();

            // White space is not preserved
            doc.PreserveWhitespace = false;

            // Load the XML document from the template file
            doc.Load(redliningCirclePath);

            // Change the Feature Source ID
            XmlNode resID = doc.GetElementsByTagName("ResourceId").Item(0);
            XmlNode resIDValue = doc.CreateTextNode(circleLayerResourceID.ToString());
            resID.AppendChild(resIDValue);

            // Change the Feature Class Name
            XmlNode name = doc.GetElementsByTagName("FeatureName").Item(0);
            // The feature name must match the circle class name set above.
            name.InnerText = RedliningCircleLayerName;

            // Remove the byte order mark 
            MemoryStream memStream = new MemoryStream();

            // Save the xml to memory
            doc.Save(memStream);

            // Get the byte array
            byte[] bytes = memStream.ToArray();

            // Careful - if you don't have that byte order mark, File.OpenText wants to default to ANSI
            Encoding encoding = Encoding.UTF8;
            string outputString = new string(encoding.GetChars(bytes));

            // Output the result to a new byte array
            bytes = new byte[outputString.Length - 1];
            encoding.GetBytes(outputString, 1, outputString.Length - 1, bytes, 0);

            // Create a layer from the layer resource
            MgByteSource source = new MgByteSource(bytes, bytes.Length);
            source.SetMimeType("text/xml");

            // The id is built by concatenation but has the same form UpdateCircleStyle formats, so
            // that method finds this definition.
            MgResourceIdentifier circleResID =
                new MgResourceIdentifier("Session:"
                                         + map.GetSessionId() + "//" + RedliningCircleLayerName + ".LayerDefinition");

            // step 9: Add to resource using the setResource method of MgrResourceService
            resourceService.SetResource(circleResID, source.GetReader(), null);

            // Finally create a layer and add it to the map
            MgLayer circleLayer = new MgLayer(circleResID, resourceService);

            circleLayer.SetName(RedliningCircleLayerName);
            circleLayer.SetLegendLabel("Redlining Circle");
            circleLayer.SetDisplayInLegend(false);
            circleLayer.SetSelectable(true);

            return circleLayer;
        }

        /// <summary>
        /// Moves the layer to index 0, the top of the draw order, unless it is already there.
        /// Callers pass a layer they just found in the same collection.
        /// </summary>
        private static void MoveLayerToFirst(IList<MgLayerBase> layers, MgLayerBase layer)
        {
            int i = layers.IndexOf(layer);
            if (i == 0)
            {
                return;
            }
            layers.RemoveAt(i);
            layers.Insert(0, layer);
        }

        /// <summary>
        /// Reads the comma-split digitize fields. The split keeps the commas as entries, so index 2
        /// holds the vertex count and the coordinates sit at every second index from 4. For
        /// "LineString,2,10,20,30,40,Note" the vertices are (10,20) and (30,40), and the text is
        /// "Note". Fewer than two vertices draws nothing.
        /// </summary>
        private void ProcessRedliningLineString(string[] splitResult)
        {
            int vertex = int.Parse(splitResult[2]);

            if (vertex < 2)
            {
                return;
            }

            // Initiate the item collection
            MgCoordinateCollection vertexs = new MgCoordinateCollection();

            MgGeometryFactory mgGeod = new MgGeometryFactory();
            int k = 4;
            while (vertex > 0)
            {
                // Coordinates are parsed with the invariant culture, so a dot is the decimal
                // separator whatever the server locale.
                double X = double.Parse(splitResult[k], CultureInfo.InvariantCulture);
                k += 2;
                double Y = double.Parse(splitResult[k], CultureInfo.InvariantCulture);
                k += 2;
                MgCoordinate myCor = mgGeod.CreateCoordinateXY(X, Y);
                vertexs.Add(myCor);
                vertex--;
            }

            MgLineString myLineSeg = mgGeod.CreateLineString(vertexs);
            // Insert the points to the embedded data
            // Linestring Properties - fixed style, text comes from description
            StringBuilder stringStyleIDPara = new StringBuilder();
            // Everything after the last Y value is joined back, separators included, so commas
            // inside the text survive: "...,40,a,b" yields "a,b".
            for (; k < splitResult.Length; k++)
            {
                stringStyleIDPara.Append(splitResult[k]);
            }

            InsertLineString(myLineSeg, stringStyleIDPara.ToString());
        }

        /// <summary>
        /// Inserts the line into the redlining line layer of each listed map. For each map, the
        /// layer moves to the top and a new style rule is prepended. One feature carrying the text
        /// and the new StyleID is then written to the layer's session feature source, and the map
        /// is saved.
        /// </summary>
        private void InsertLineString(MgGeometry lineString, string inputText)
        {
            foreach (string mapName in AllMapNames)
            {
                // Open map from MapName
                MgMap map = new MgMap();
                map.Open(resourceService, mapName);

                // Get Layer by name.
                MgLayer mgLineStringLayer =
                    GetLayerByName(map, RedliningLineLayerName);

                // A map without the layer ends the whole loop through break, so later maps in the
                // list are not updated either.
                if (mgLineStringLayer == null)
                {
                    break;
                }

                // Moving the layer to the top makes redlining draw over every other layer of the
                // map.
                MoveLayerToFirst(map.GetLayers(),
                                 mgLineStringLayer);
                // Update our line/area style
                UpdateLineStringStyle(map, RedliningLineLayerName);

                // Create feature
                MgFeatureCommandCollection mgCommandCollection = new MgFeatureCommandCollection();

                MgPropertyCollection mgPropertyCollection = new MgPropertyCollection();
                mgPropertyCollection.Add(new MgStringProperty("Text", inputText));
                // StyleID is read after the style update, so it matches the Filter of the rule
                // just prepended.
                mgPropertyCollection.Add(new MgInt32Property("StyleID", lineStyle.ID));


                MgAgfReaderWriter myReaderWriter = new MgAgfReaderWriter();
                // The geometry is written as AGF bytes by the reader-writer, the form the geometry
                // property holds.
                mgPropertyCollection.Add(new MgGeometryProperty("Location", myReaderWriter.Write(lineString)));

                // Get Feature Class Name
                string className = mgLineStringLayer.GetFeatureClassName();

                MgInsertFeatures mgInsertCommand = new MgInsertFeatures(className, mgPropertyCollection);
                mgCommandCollection.Add(mgInsertCommand);

                // Always true here, since one insert command was just added.
                if (mgCommandCollection.GetCount() > 0)
                {
                    // Get Feature Source
                    MgResourceIdentifier mgFeatureSourceID =
                        new MgResourceIdentifier("Session:" + map.GetSessionId()
                                                 + @"//" + mgLineStringLayer.GetName() + ".FeatureSource");
                    // Execute Feature Commands
                    MgPropertyCollection result = featureService.UpdateFeatures(mgFeatureSourceID,
                                                                                mgCommandCollection,
                                                                                false);

                    // Closes the feature reader returned for the insert.
                    ReleaseReader(result, mgCommandCollection);

                    // Showing the layer and forcing a refresh make the next render include the new
                    // feature.
                    mgLineStringLayer.SetVisible(true);
                    mgLineStringLayer.ForceRefresh();

                    // Save the changed map
                    map.Save(resourceService);
                }

                map.Dispose();
            }
        }

        /// <summary>
        /// Writes one circle feature per listed map, following the same steps as InsertLineString,
        /// with empty text and the next StyleID.
        /// </summary>
        private void InsertCircle(double centerX, double centerY, double radius)
        {
            foreach (string mapName in AllMapNames)
            {
                // Open map from MapName
                MgMap map = new MgMap();
                map.Open(resourceService, mapName);

                // Get Layer by name.
                MgLayer mgCircleLayer =
                    GetLayerByName(map, RedliningCircleLayerName);

                // As with lines, a map without the circle layer stops the loop for all later maps.
                if (mgCircleLayer == null)
                {
                    break;
                }

                MoveLayerToFirst(map.GetLayers(),
                                 mgCircleLayer);
                // Update our line/area style
                UpdateCircleStyle(map, RedliningCircleLayerName);


                // Create feature
                MgFeatureCommandCollection mgCommandCollection = new MgFeatureCommandCollection();

                MgPropertyCollection mgPropertyCollection = new MgPropertyCollection();
                mgPropertyCollection.Add(new MgStringProperty("Text", ""));
                mgPropertyCollection.Add(new MgInt32Property("StyleID", lineStyle.ID));

                MgGeometryFactory mgGeod = new MgGeometryFactory();
                MgCurveSegmentCollection arcs = new MgCurveSegmentCollection();

                // Do draw a circle by two arc
                MgCoordinate start = mgGeod.CreateCoordinateXY(centerX - radius, centerY);
                MgCoordinate end = mgGeod.CreateCoordinateXY(centerX + radius, centerY);
                MgCoordinate middle = mgGeod.CreateCoordinateXY(centerX, centerY + radius);
                MgArcSegment fistArc = mgGeod.CreateArcSegment(start, end, middle);

                middle = mgGeod.CreateCoordinateXY(centerX, centerY - radius);
                MgArcSegment secondArc = mgGeod.CreateArcSegment(end, start, middle);

                arcs.Add(fistArc);
                arcs.Add(secondArc);
                MgCurveString circle = mgGeod.CreateCurveString(arcs);
                MgAgfReaderWriter myReaderWriter = new MgAgfReaderWriter();
                mgPropertyCollection.Add(new MgGeometryProperty("Location", myReaderWriter.Write(circle)));

                // Get Feature Class Name
                string className = mgCircleLayer.GetFeatureClassName();

                MgInsertFeatures mgInsertCommand = new MgInsertFeatures(className, mgPropertyCollection);
                mgCommandCollection.Add(mgInsertCommand);

                if (mgCommandCollection.GetCount() > 0)
                {
                    // Get Feature Source
                    MgResourceIdentifier mgFeatureSourceID =
                        new MgResourceIdentifier("Session:" + map.GetSessionId() + @"//" + mgCircleLayer.GetName() + ".FeatureSource");

                    // Execute Feature Commands
                    MgPropertyCollection result = featureService.UpdateFeatures(mgFeatureSourceID,
                                                                                mgCommandCollection,
                                                                                false);

                    ReleaseReader(result, mgCommandCollection);

                    mgCircleLayer.SetVisible(true);
                    mgCircleLayer.ForceRefresh();

                    // Save the changed map
                    map.Save(resourceService);
                }

                map.Dispose();
            }
        }

        /// <summary>
        /// Splits with a capturing group so the commas stay in the array. Only a first field equal
        /// to LineString, ignoring case, is handled; any other feature type is ignored.
        /// </summary>
        private void ParseDigitizeInfo(string digiInfo)
        {
            // Split the digitize info to get feature type and vertexes
            Regex theRegEx = new Regex("(,)");
            string[] splitResult = theRegEx.Split(digiInfo);

            if (String.Equals(splitResult[0], "LineString", StringComparison.CurrentCultureIgnoreCase))
            {
                ProcessRedliningLineString(splitResult);
            }
        }

        /// <summary>
        /// Increments the style id and builds a LineRule filtered on StyleID=&lt;id&gt; from the
        /// current pattern, thickness, color and unit. The rule is prepended to the first
        /// LineTypeStyle of the named session layer definition, the definition is written back, and
        /// the map is saved. Rules pile up one per call, newest first, and none are removed here.
        /// </summary>
        private void UpdateLineStringStyle(MgMap map,
                                           string layerName)
        {
            if (lineStyle == null)
            {
                return;
            }

            // Plus 1 for new style id
            lineStyle.ID += 1;

            StringBuilder styleBuilder = new StringBuilder();
            styleBuilder.AppendLine("<LineRule>");
            styleBuilder.AppendLine("<LegendLabel></LegendLabel>");
            // The template values are overwritten below; only the element structure of the rule is
            // kept.
            styleBuilder.AppendLine("<Filter>StyleID = 0</Filter>");
            styleBuilder.AppendLine("<LineSymbolization2D>");
            styleBuilder.AppendLine("<LineStyle>Solid</LineStyle>");
            styleBuilder.AppendLine("<Thickness>0</Thickness>");
            styleBuilder.AppendLine("<Color>ff000000</Color>");
            styleBuilder.AppendLine("<Unit>Points</Unit>");
            styleBuilder.AppendLine("</LineSymbolization2D>");
            styleBuilder.AppendLine("</LineRule>");

            // Create an XML document
            XmlDocument newStyle = new XmlDocument();

            newStyle.LoadXml(styleBuilder.ToString());

            // Fill in the style parameters, the filter parameters
            XmlNode filter = newStyle.GetElementsByTagName("Filter").Item(0);
            // With ID 3, the rule filter reads StyleID=3, matching the feature that is inserted
            // next.
            filter.InnerText = "StyleID=" + lineStyle.ID;

            // The line style parameter
            XmlNode lineStyleNode = newStyle.GetElementsByTagName("LineStyle").Item(0);
            lineStyleNode.InnerText = lineStyle.Pattern;

            // The thickness parameter
            XmlNode thicknessNode = newStyle.GetElementsByTagName("Thickness").Item(0);
            thicknessNode.InnerText = lineStyle.Thickness.ToString();

            // Specify Color 
            XmlNode resColor = newStyle.GetElementsByTagName("Color").Item(0);
            resColor.InnerText = lineStyle.Color;

            // Specify Unit 
            XmlNode resUnit = newStyle.GetElementsByTagName("Unit").Item(0);
            resUnit.InnerText = lineStyle.Unit;

            // Save the new style to the existing layer's style
            MgResourceIdentifier layerResID =
                new MgResourceIdentifier(string.Format("Session:{0}//{1}.LayerDefinition", map.GetSessionId(), layerName));

            // Reads and parses the XML representation of the layer.
            MgByteReader reader = resourceService.GetResourceContent(layerResID);
            Encoding encoding = Encoding.UTF8;
            string result = reader.ToString();

            // Create an XML document
            XmlDocument layerDef = new XmlDocument();

            // Reads and parses the XML representation of the layer.
            layerDef.LoadXml(result);

            // Prepends the new style to the LineTypeStyle node of the existing layer
            // and writes the layer back to the resource service

            XmlNode layerResult = layerDef.GetElementsByTagName("LineTypeStyle").Item(0);
            // Prepending places the new rule before all earlier rules in the LineTypeStyle.
            layerResult.InnerXml = newStyle.InnerXml + layerResult.InnerXml;

            // Remove the byte order mark 
            MemoryStream memStream = new MemoryStream();

            // Save the xml to memory
            layerDef.Save(memStream);

            // Get the byte array
            byte[] bytes = memStream.ToArray();

            // Careful - if you don't have that byte order mark, File.OpenText wants to default to ANSI
            result = new string(encoding.GetChars(bytes));

            // Output the result to a new byte array
            bytes = new byte[result.Length - 1];
            encoding.GetBytes(result, 1, result.Length - 1, bytes, 0);


            // Create a layer from the layer resource
            MgByteSource source = new MgByteSource(bytes, bytes.Length);
            source.SetMimeType("text/xml");
            resourceService.SetResource(layerResID, source.GetReader(), null);

            // The map is saved after the layer definition is rewritten, so the stored map refers
            // to the updated style.
            map.Save(resourceService);
        }

        /// <summary>
        /// Does the same as UpdateLineStringStyle, but for the circle layer. Both methods share
        /// lineStyle, so line and circle rules draw their ids from one counter.
        /// </summary>
        private void UpdateCircleStyle(MgMap map,
                                       string layerName)
        {
            if (lineStyle == null)
            {
                return;
            }

            // Plus 1 for new style id
            lineStyle.ID += 1;

            StringBuilder styleBuilder = new StringBuilder();
            styleBuilder.AppendLine("<LineRule>");
            styleBuilder.AppendLine("<LegendLabel></LegendLabel>");
            styleBuilder.AppendLine("<Filter>StyleID = 0</Filter>");
            styleBuilder.AppendLine("<LineSymbolization2D>");
            styleBuilder.AppendLine("<LineStyle>Solid</LineStyle>");
            styleBuilder.AppendLine("<Thickness>0</Thickness>");
            styleBuilder.AppendLine("<Color>ff000000</Color>");
            styleBuilder.AppendLine("<Unit>Points</Unit>");
            styleBuilder.AppendLine("</LineSymbolization2D>");
            styleBuilder.AppendLine("</LineRule>");

            // Create an XML document
            XmlDocument newStyle = new XmlDocument();

            newStyle.LoadXml(styleBuilder.ToString());

            // Fill in the style parameters, the filter parameters
            XmlNode filter = newStyle.GetElementsByTagName("Filter").Item(0);
            filter.InnerText = "StyleID=" + lineStyle.ID;

            // The line style parameter
            XmlNode lineStyleNode = newStyle.GetElementsByTagName("LineStyle").Item(0);
            lineStyleNode.InnerText = lineStyle.Pattern;

            // The thickness parameter
            XmlNode thicknessNode = newStyle.GetElementsByTagName("Thickness").Item(0);
            thicknessNode.InnerText = lineStyle.Thickness.ToString();

            // Specify Color 
            XmlNode resColor = newStyle.GetElementsByTagName("Color").Item(0);
            resColor.InnerText = lineStyle.Color;

            // Specify Unit 
            XmlNode resUnit = newStyle.GetElementsByTagName("Unit").Item(0);
            resUnit.InnerText = lineStyle.Unit;

            // Save the new style to the existing layer's style
            MgResourceIdentifier layerResID =
                new MgResourceIdentifier(string.Format("Session:{0}//{1}.LayerDefinition", map.GetSessionId(), layerName));

            // Reads and parses the XML representation of the layer.
            MgByteReader reader = resourceService.GetResourceContent(layerResID);
            Encoding encoding = Encoding.UTF8;
            string result = reader.ToString();

            // Create an XML document
            XmlDocument layerDef = new XmlDocument();

            // Reads and parses the XML representation of the layer.
            layerDef.LoadXml(result);

            // Prepends the new style to the LineTypeStyle node of the existing layer
            // and writes the layer back to the resource service

            XmlNode layerResult = layerDef.GetElementsByTagName("LineTypeStyle").Item(0);
            layerResult.InnerXml = newStyle.InnerXml + layerResult.InnerXml;

            // Remove the byte order mark 
            MemoryStream memStream = new MemoryStream();

            // Save the xml to memory
            layerDef.Save(memStream);

            // Get the byte array
            byte[] bytes = memStream.ToArray();

            // Careful - if you don't have that byte order mark, File.OpenText wants to default to ANSI
            result = new string(encoding.GetChars(bytes));

            // Output the result to a new byte array
            bytes = new byte[result.Length - 1];
            encoding.GetBytes(result, 1, result.Length - 1, bytes, 0);


            // Create a layer from the layer resource
            MgByteSource source = new MgByteSource(bytes, bytes.Length);
            source.SetMimeType("text/xml");
            resourceService.SetResource(layerResID, source.GetReader(), null);

            map.Save(resourceService);
        }

        /// <summary>
        /// Walks the update results, paired by index with the commands, and closes the feature
        /// reader returned for each insert. A null result does nothing, and the walk ends at the
        /// first insert whose reader is null.
        /// </summary>
        private static void ReleaseReader(MgPropertyCollection res,
                                          MgFeatureCommandCollection commands)
        {
            if (res == null)
            {
                return;
            }

            int resCnt = res.GetCount();
            for (int i = 0; i < resCnt; i++)
            {
                // Get Update Result
                MgFeatureCommand mgFeatureCommand = commands.GetItem(i);
                // Only insert commands return a feature reader, so results of other commands are
                // skipped.
                if (mgFeatureCommand is MgInsertFeatures)
                {
                    // Get update result 
                    MgFeatureProperty mgFeatureProperty = res.GetItem(i) as MgFeatureProperty;
                    if (mgFeatureProperty != null)
                    {
                        MgFeatureReader mgFeatureReader = mgFeatureProperty.GetValue();
                        if (mgFeatureReader == null)
                        {
                            return;
                        }
                        mgFeatureReader.Close();
                    }
                }
            }
        }

        /// <summary>
        /// Deletes every feature whose id is zero or more from the layer's own feature source, then
        /// refreshes the layer and saves the map.
        /// </summary>
        private void RemoveAllFeaturesOnRedliningLayer(MgMap map, MgLayerBase layer)
        {
            string className = layer.GetFeatureClassName();

            string featureSourceName = layer.GetFeatureSourceId();

            MgResourceIdentifier mgFeatureSourceID = new MgResourceIdentifier(featureSourceName);
            MgFeatureCommandCollection commands = new MgFeatureCommandCollection();
            // The condition matches every id of zero or more, which clears the auto-numbered
            // features.
            commands.Add(new MgDeleteFeatures(className, "id >= 0"));
            if (commands.GetCount() > 0)
            {
                MgPropertyCollection result = featureService.UpdateFeatures(mgFeatureSourceID, commands, false);
                ReleaseReader(result, commands);
                layer.ForceRefresh();

                // Save the changed map
                map.Save(resourceService);
            }
        }

        /// <summary>
        /// Asks the map agent to set the map's display DPI with a GETVISIBLEMAPEXTENT request, but
        /// only when it differs from the one requested. The old DPI is recorded only after a 200
        /// reply, so RestoreMapDpi acts only on maps that were really changed. A non-HTTP reply
        /// returns without recording anything.
        /// </summary>
        private void ChangeMapDpi(string mapAgentUrl, MgMap mgMap, int dpi, IDictionary<MgMap, int> originalDPIs)
        {
            if (mgMap.DisplayDpi != dpi)
            {
                string url = string.Format("{0}?OPERATION=GETVISIBLEMAPEXTENT&VERSION=1.0.0&SESSION={1}&MAPNAME={2}&SETDISPLAYDPI={3}",
                    mapAgentUrl, mgSessionID, mgMap.Name, dpi);
                int originalDpi = mgMap.DisplayDpi;

                WebRequest req = WebRequest.Create(url);
                try
                {
                    using (WebResponse resp = req.GetResponse())
                    {
                        HttpWebResponse httpResp = resp as HttpWebResponse;
                        if (httpResp == null)
                        {
                            return;
                        }
                        if (httpResp.StatusCode == HttpStatusCode.OK)
                        {
                            originalDPIs[mgMap] = originalDpi;
                        }
                        else
                        {
                            // A reply other than 200 becomes an ArgumentException carrying the
                            // requested DPI.
                            throw new ArgumentException(string.Format(Properties.Resources.ErrorChangingMapDpi, dpi));
                        }
                    }
                }
                catch (InvalidOperationException ex)
                {
                    // WebException derives from InvalidOperationException, so network and protocol
                    // failures are also wrapped as ArgumentException.
                    throw new ArgumentException(string.Format(Properties.Resources.ErrorChangingMapDpi, dpi), ex);
                }
            }
        }

        /// <summary>
        /// Sends the recorded DPI back through the same request and removes the record after
        /// success. A map with no record is left alone. A failing reply raises ArgumentException
        /// and keeps the record.
        /// </summary>
        private void RestoreMapDpi(MgMap mgMap, string mapAgentUrl, IDictionary<MgMap, int> originalDPIs)
        {
            if (originalDPIs.ContainsKey(mgMap))
            {
                string url = string.Format("{0}?OPERATION=GETVISIBLEMAPEXTENT&VERSION=1.0.0&SESSION={1}&MAPNAME={2}&SETDISPLAYDPI={3}",
                    mapAgentUrl, mgSessionID, mgMap.Name, originalDPIs[mgMap]);

                WebRequest req = WebRequest.Create(url);
                try
                {
                    using (WebResponse resp = req.GetResponse())
                    {
                        HttpWebResponse httpResp = resp as HttpWebResponse;
                        if (httpResp == null)
                        {
                            return;
                        }
                        if (httpResp.StatusCode != HttpStatusCode.OK)
                        {
                            throw new ArgumentException(string.Format(Properties.Resources.ErroRestoringMapDpi, originalDPIs[mgMap]));
                        }
                    }
                    // The record is removed only after a successful reply, so a retry still finds
                    // the original DPI.
                    originalDPIs.Remove(mgMap);
                }
                catch (InvalidOperationException ex)
                {
                    throw new ArgumentException(string.Format(Properties.Resources.ErroRestoringMapDpi, originalDPIs[mgMap]), ex);
                }
            }
        }

        #endregion Redlining

        #region Print filters (visibility and filters)

        /// <summary>
        /// Hides layers of plot classes, matched directly or through their _CALCPROP base name. It
        /// records the ones already hidden so ShowPlotLayers leaves them off.
        /// </summary>
        private void HidePlotLayers(MgMapBase map, ICollection<string> originallyInvisibleLayers)
        {
            foreach (MgLayer layer in map.GetLayers())
            {
                string featureClassName = layer.FeatureClassName.Substring(layer.FeatureClassName.IndexOf(":") + 1).ToUpperInvariant();
                if (plotFeatureClassNames.Contains(featureClassName) || plotFeatureClassNames.Contains(GetOriginalFeatureClassName(featureClassName)))
                {
                    if (layer.Visible)
                    {
                        // If the layer will be set to not visible, it must be restored to visibility
                        // in it was so before applying filters, if not, it should be left not visible
                        layer.Visible = false;
                    }
                    else
                    {
                        originallyInvisibleLayers.Add(layer.Name);
                    }
                }
            }
        }

        /// <summary>
        /// Reverses HidePlotLayers with the same matching: every matched layer not recorded as
        /// already hidden becomes visible again.
        /// </summary>
        private void ShowPlotLayers(MgMapBase map, ICollection<string> originallyInvisibleLayers)
        {
            foreach (MgLayer layer in map.GetLayers())
            {
                string featureClassName = layer.FeatureClassName.Substring(layer.FeatureClassName.IndexOf(":") + 1).ToUpperInvariant();
                if (plotFeatureClassNames.Contains(featureClassName) || plotFeatureClassNames.Contains(GetOriginalFeatureClassName(featureClassName)))
                {
                    // If the layer was not originally invisible, restore visibility
                    if (!originallyInvisibleLayers.Contains(layer.Name))
                    {
                        layer.Visible = true;
                    }
                }
            }
        }

        /// <summary>
        /// Filters each plot layer, matched directly or through its _CALCPROP base name, to this
        /// plot's rows, and records the filters it had before. Every other layer is hidden, and the
        /// ones already hidden are recorded. RestoreLayersInPlot undoes both steps.
        /// </summary>
        private void ProcessLayersInPlot(MgMapBase map, IPlotEntity plot, ICollection<long> plotMapFIDs, ICollection<string> originallyInvisibleLayers, IDictionary<string, string> originalFilters)
        {
            foreach (MgLayer layer in map.GetLayers())
            {
                string featureClassName = layer.FeatureClassName.Substring(layer.FeatureClassName.IndexOf(":") + 1).ToUpperInvariant();
                if (plotFeatureClassNames.Contains(featureClassName))
                {
                    string filter = GetPlotFeatureFilter(featureClassName, plot, plotMapFIDs);
                    FilterLayer(layer, filter, originalFilters);
                }
                else
                {
                    // A calculated-property class is filtered with the rules of its base class,
                    // for example PLT_PLOT_MAP for PLT_PLOT_MAP_CALCPROP.
                    featureClassName = GetOriginalFeatureClassName(featureClassName);
                    if (plotFeatureClassNames.Contains(featureClassName))
                    {
                        string originalFilter = GetPlotFeatureFilter(featureClassName, plot, plotMapFIDs);
                        FilterLayer(layer, originalFilter, originalFilters);
                    }
                    else
                    {
                        if (layer.Visible)
                        {
                            // If the layer will be set to not visible, it must be restored to visibility
                            // in it was so before applying filters, if not, it should be left not visible
                            layer.Visible = false;
                        }
                        else
                        {
                            originallyInvisibleLayers.Add(layer.Name);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Undoes ProcessLayersInPlot with the same matching. Plot layers get their recorded filter
        /// back, or none if nothing was recorded. Other layers become visible unless they were
        /// recorded as already hidden.
        /// </summary>
        private void RestoreLayersInPlot(MgMapBase map, ICollection<string> originallyInvisibleLayers, IDictionary<string, string> originalFilters)
        {
            foreach (MgLayer layer in map.GetLayers())
            {
                string featureClassName = layer.FeatureClassName.Substring(layer.FeatureClassName.IndexOf(":") + 1).ToUpperInvariant();
                if (plotFeatureClassNames.Contains(featureClassName))
                {
                    UnfilterLayer(layer, originalFilters);
                }
                else
                {
                    featureClassName = GetOriginalFeatureClassName(featureClassName);

                    if (plotFeatureClassNames.Contains(featureClassName))
                    {
                        UnfilterLayer(layer, originalFilters);
                    }
                    else
                    {
                        // If the layer was not originally invisible, restore visibility.
                        if (!originallyInvisibleLayers.Contains(layer.Name))
                        {
                            layer.Visible = true;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Cuts the name at its last _CALCPROP: PLT_PLOT_MAP_CALCPROP_X gives PLT_PLOT_MAP. A name
        /// without the marker, or one that starts with it, comes back unchanged.
        /// </summary>
        private static string GetOriginalFeatureClassName(string layerFeatureClassName)
        {
            int indexOfPrefix = layerFeatureClassName.LastIndexOf("_CALCPROP");
            if (indexOfPrefix <= 0)
            {
                return layerFeatureClassName;
            }

            return layerFeatureClassName.Substring(0, indexOfPrefix);
        }

        /// <summary>
        /// Builds the filter that keeps one plot's rows of a class. The plot is matched by FID and
        /// its direct children by FID_PARENT_PLOT. Plot-map children get an IN over the map FIDs,
        /// two table classes go through their owners' FIDs, and PLT_PLOT_TBL matches on FID_PARENT.
        /// Unknown classes, and table classes with no owners, get an empty string.
        /// </summary>
        private static string GetPlotFeatureFilter(string featureClassName, IPlotEntity plot, ICollection<long> plotMapFIDs)
        {
            if (string.Compare(featureClassName, "PLT_PLOT", true) == 0)
            {
                // get itself
                return string.Format("{0} = {1}", "FID", plot.Feature.FID);
            }

            if (string.Compare(featureClassName, "PLT_PLOT_COVER", true) == 0
                || string.Compare(featureClassName, "PLT_PLOT_DECORATION", true) == 0
                || string.Compare(featureClassName, "PLT_PLOT_DECORATION_TEXT", true) == 0
                || string.Compare(featureClassName, "PLT_PLOT_IMAGE", true) == 0
                || string.Compare(featureClassName, "PLT_PLOT_LEGEND", true) == 0
                || string.Compare(featureClassName, "PLT_PLOT_MAP", true) == 0
                || string.Compare(featureClassName, "PLT_PLOT_NA", true) == 0
                || string.Compare(featureClassName, "PLT_PLOT_SCALEBAR", true) == 0
                || string.Compare(featureClassName, "PLT_V_GRID_EXTLINE_TBL", true) == 0)
            {
                // get children
                return string.Format("{0} = {1}", "FID_PARENT_PLOT", plot.Feature.FID);
            }

            if (string.Compare(featureClassName, "PLT_PLOT_CROSSHAIR", true) == 0
                || string.Compare(featureClassName, "PLT_PLOT_GRID", true) == 0
                || string.Compare(featureClassName, "PLT_PLOT_GRID_EXTLINE", true) == 0
                || string.Compare(featureClassName, "PLT_PLOT_GRID_FRAME", true) == 0
                || string.Compare(featureClassName, "PLT_PLOT_ISLAND_COVER", true) == 0)
            {
                // get children of maps
                TBConnection connection = plot.Connection.Connection;

                ISchemaInfo schemaInfo = connection.GetSchemaInfo();
                ISqlBuilder sqlBuilder = Factory.GetInstance(connection).CreateSqlBuilder(connection);
                // The connection's SQL builder writes the IN condition. All five classes use the
                // FID_PARENT_MAP attribute as read from the PLT_PLOT_CROSSHAIR schema.
                string inClause = sqlBuilder.BuildInCondition("FID_PARENT_MAP", ParameterType.Int64,
                    plotMapFIDs, schemaInfo.GetLazyAttribute("PLT_PLOT_CROSSHAIR", "FID_PARENT_MAP"));
                return inClause;
            }

            if (string.Equals(featureClassName, "PLT_PLOT_DECORATION_TBL", StringComparison.CurrentCultureIgnoreCase))
            {
                // This feature has FID_PARENT, pointing to the decorations of the plot
                List<long> parentFIDs = new List<long>() {plot.Feature.FID};
                // The decoration FIDs are the plot's ownership children in PLT_PLOT_DECORATION.
                // Table rows are then matched on FID_PARENT against that list.
                List<long> decorationFIDs = GetPlotChildrenFids(plot, "PLT_PLOT", parentFIDs, "PLT_PLOT_DECORATION");

                if (decorationFIDs.Count == 0)
                {
                    return string.Empty;
                }

                TBConnection connection = plot.Connection.Connection;
                ISchemaInfo schemaInfo = connection.GetSchemaInfo();
                ISqlBuilder sqlBuilder = Factory.GetInstance(connection).CreateSqlBuilder(connection);

                string inClause = sqlBuilder.BuildInCondition("FID_PARENT", ParameterType.Int64,
                    decorationFIDs, schemaInfo.GetLazyAttribute("PLT_PLOT_DECORATION_TBL", "FID_PARENT"));
                return inClause;
            }

            if (string.Equals(featureClassName, "PLT_PLOT_GRID_EXTLINE_TBL", StringComparison.CurrentCultureIgnoreCase))
            {
                // This feature has FID_PARENT, pointing to the grid ext lines of the plot maps
                List<long> gridExtlineFIDs = GetPlotChildrenFids(plot, "PLT_PLOT_MAP", plotMapFIDs, "PLT_PLOT_GRID_EXTLINE");

                if (gridExtlineFIDs.Count == 0)
                {
                    return string.Empty;
                }

                TBConnection connection = plot.Connection.Connection;
                ISchemaInfo schemaInfo = connection.GetSchemaInfo();
                ISqlBuilder sqlBuilder = Factory.GetInstance(connection).CreateSqlBuilder(connection);

                string inClause = sqlBuilder.BuildInCondition("FID_PARENT", ParameterType.Int64, 
                    gridExtlineFIDs, schemaInfo.GetLazyAttribute("PLT_PLOT_GRID_EXTLINE_TBL", "FID_PARENT"));
                return inClause;
            }

            // Any other class gets no filter at all.
            if (!string.Equals(featureClassName, "PLT_PLOT_TBL", StringComparison.CurrentCultureIgnoreCase))
            {
                return string.Empty;
            }

            return string.Format("{0} = {1}", "FID_PARENT", plot.Feature.FID);
        }

        /// <summary>
        /// Asks the parent feature class for the ownership children of the given parent FIDs. It
        /// keeps only those whose child class id equals the requested class, in the order returned
        /// and with duplicates kept.
        /// </summary>
        private static List<long> GetPlotChildrenFids(IPlotEntity plot, string parentFeatureClassName, ICollection<long> parentFids, string childFeatureClassName)
        {
            List<long> children = new List<long>();
            FeatureClass plotFeatureClass = plot.Feature.FeatureClass.Connection.FeatureClasses[parentFeatureClassName];
            FeatureClass childFc = plot.Feature.FeatureClass.Connection.FeatureClasses[childFeatureClassName];

            HashMap<long, MultiHashMap<long, long, HashSet<long>>> allRelKindUfoRelatedFc = new HashMap<long, MultiHashMap<long, long, HashSet<long>>>();
            plotFeatureClass.GetChildrenFeatureIDs(parentFids, allRelKindUfoRelatedFc, (int)Renritor.Data.RelationType.Ownership, true);
            foreach (MultiHashMap<long, long, HashSet<long>> multiHashMap in allRelKindUfoRelatedFc.Values)
            {
                foreach (KeyValuePair<long, ICollection<long>> ufoFids in multiHashMap)
                {
                    // Inner keys are feature class ids, so matching the child class id selects
                    // that class's FIDs.
                    if (ufoFids.Key == childFc.ID)
                    {
                        foreach (long fid in ufoFids.Value)
                        {
                            children.Add(fid);
                        }
                    }
                }
            }

            return children;
        }

        /// <summary>
        /// Applies a filter to a layer
        /// </summary>
        /// <param name="layer">The layer to filter</param>
        /// <param name="filter">The filter to apply</param>
        /// <param name="originalFilters">A dictionary with the layer names as keys and the original filter as value</param>
        private void FilterLayer(MgLayerBase layer, string filter, IDictionary<string, string> originalFilters)
        {
            XmlDocument xmlDocument = new XmlDocument();
            string tempPath = string.Format(@"{0}{1}.xml", Path.GetTempPath(), Guid.NewGuid());
            XmlNode xmlNode;

            try
            {
                // The definition is read through a uniquely named temporary file, which is deleted
                // right after loading. Any failure is logged and rethrown.
                resourceService.GetResourceContent(layer.LayerDefinition).ToFile(tempPath);
                xmlDocument.Load(tempPath);
                File.Delete(tempPath);

                xmlNode = xmlDocument.SelectSingleNode("/LayerDefinition/VectorLayerDefinition/Filter");
            }
            catch(Exception ex)
            {
                logger.Error("Error occurred when save the layer definition as xml to the temp folder");
                logger.Error(ex.ToString());

                throw;
            }

            // A definition without a Filter element gets one inserted right after its
            // FeatureNameType element.
            if (xmlNode == null)
            {
                xmlNode = xmlDocument.CreateElement("Filter");
                XmlNode previousSibling = xmlDocument.SelectSingleNode("/LayerDefinition/VectorLayerDefinition/FeatureNameType");
                previousSibling.ParentNode.InsertAfter(xmlNode, previousSibling);
            }
            else
            {
                string previousFilter = xmlNode.InnerText;
                // If the filter is already the same, the method returns without writing or
                // recording anything.
                if (string.Equals(previousFilter, filter, StringComparison.InvariantCulture))
                {
                    // Nothing to do here
                    return;
                }

                // Only a non-empty prior filter is recorded under the layer name, and a later call
                // for the same name overwrites the record.
                if (!string.IsNullOrEmpty(xmlNode.InnerText))
                {
                    originalFilters[layer.Name] = xmlNode.InnerText;
                }
            }

            xmlNode.InnerText = filter;
            byte[] bytes = Encoding.UTF8.GetBytes(xmlDocument.OuterXml);

            MgByteSource source = new MgByteSource(bytes, bytes.Length);
            source.SetMimeType("text/xml");

            // The whole document is written back, replacing the layer definition resource that the
            // layer points to.
            resourceService.SetResource(layer.LayerDefinition, source.GetReader(), null);
            source.Dispose();
        }

        /// <summary>
        /// Puts a layer's filter back to the one FilterLayer recorded, or empties it when nothing
        /// was recorded. Definitions without a Filter element, and empty filters with no record,
        /// are not rewritten. The record itself stays in the dictionary.
        /// </summary>
        private void UnfilterLayer(MgLayerBase layer, IDictionary<string, string> originalFilters)
        {
            XmlDocument xmlDocument = new XmlDocument();
            string tempPath = string.Format(@"{0}{1}.xml", Path.GetTempPath(), Guid.NewGuid());
            XmlNode xmlNode;

            try
            {
                resourceService.GetResourceContent(layer.LayerDefinition).ToFile(tempPath);
                xmlDocument.Load(tempPath);
                File.Delete(tempPath);

                xmlNode = xmlDocument.SelectSingleNode("/LayerDefinition/VectorLayerDefinition/Filter");
            }
            catch(Exception ex)
            {
                logger.Error("Error occurred when save the layer definition as xml to the temp folder");
                logger.Error(ex.ToString());

                throw;
            }

            if (xmlNode == null)
            {
                return;
            }

            string filter = xmlNode.InnerText;
            bool hasOriginalFilter = originalFilters.ContainsKey(layer.Name);

            if (string.IsNullOrEmpty(filter) && !hasOriginalFilter)
            {
                return;
            }

            string originalFilter = hasOriginalFilter ? originalFilters[layer.Name] : string.Empty;
            xmlNode.InnerText = originalFilter;

            byte[] bytes = Encoding.UTF8.GetBytes(xmlDocument.OuterXml);
            MgByteSource source = new MgByteSource(bytes, bytes.Length);
            source.SetMimeType("text/xml");

            resourceService.SetResource(layer.LayerDefinition, source.GetReader(), null);
            source.Dispose();
        }

        #endregion Print filters (visibility and filters)

        /// <summary>
        /// Renders the bounding box of a region at canvasFactor model units per pixel. A region
        /// that fits one tile takes a single RenderMap call; a larger one is split into tiles of at
        /// most 1587 by 2244 pixels, pasted into one bitmap. The image is then rotated if an angle
        /// is given and trimmed by one pixel on each side. The caller owns the result.
        /// </summary>
        private Bitmap GenerateMapPicture(MgMap mgMap, MgSelection mgSelection, Geometry queryRegion, double canvasFactor, Size canvasSize, double rotationRadiansCCW, 
            Color backgroundColor, int? dpi)
        {
            // Get the covering rectangle
            BoundingCube boundingCube = queryRegion.Bounds;
 
            // Rectangle to file
            int rectangleToRenderWidth = (int) (boundingCube.Width/canvasFactor);
            // A box of 1500 by 1000 units at factor 0.5 gives 3000 by 2000 pixels.
            int rectangleToRenderHeight = (int) (boundingCube.Height/canvasFactor);

            // util to calculate map bounds
            double tileWidth = MAX_TILE_WIDTH*canvasFactor;
            // Tile sizes in model units, so tile envelopes line up with the pixel tiles.
            double tileHeight = MAX_TILE_HEIGHT*canvasFactor;

            // Ceiling division: 3000 / 1587 is 1 with a remainder, giving 2 columns, and 2000 /
            // 2244 is 0 with a remainder, giving 1 row.
            int widthDiv = rectangleToRenderWidth/MAX_TILE_WIDTH;
            if (widthDiv*MAX_TILE_WIDTH != rectangleToRenderWidth)
                widthDiv++;
            int heightDiv = rectangleToRenderHeight/MAX_TILE_HEIGHT;

            if (heightDiv*MAX_TILE_HEIGHT != rectangleToRenderHeight)
                heightDiv++;
            if ((heightDiv == 0) || (widthDiv == 0))
            {
                // A single transparent pixel bitmap is returned when the region is under one
                // pixel in either direction.
                return new Bitmap(1, 1);
            }
            MgColor mgBackgroundColor = new MgColor(backgroundColor);

            Bitmap coverPlot;
            Bitmap mapaPlot = null;
            try
            {
                // A single tile is rendered straight at the full pixel size, with no composing
                // bitmap.
                if (heightDiv == 1 && widthDiv == 1)
                {
                    string pathTemporary = string.Format(@"{0}{1}.png", Path.GetTempPath(), Guid.NewGuid()); 
                    MgEnvelope mgEnvelope = new MgEnvelope(boundingCube.MinX, boundingCube.MinY,
                                                           boundingCube.MaxX, boundingCube.MaxY);
                    MgByteReader Reader = renderingService.RenderMap(mgMap,
                                                                     mgSelection,
                                                                     mgEnvelope,
                                                                     rectangleToRenderWidth,
                                                                     rectangleToRenderHeight,
                                                                     mgBackgroundColor, 
                                                                     "PNG",
                                                                     false);

                    try
                    {
                        try
                        {
                            Reader.ToFile(pathTemporary);
                        }
                        catch (Exception excep)
                        {
                            logger.Error("Error occured when store the picture to the temp folder", excep);
                            throw;
                        }
                        // The rendered PNG is loaded from the temporary file, and a given dpi
                        // overrides its resolution.
                        mapaPlot = new Bitmap(pathTemporary);
                        if (dpi.HasValue)
                            mapaPlot.SetResolution(dpi.Value, dpi.Value);
                    }
                    finally
                    {
                        try
                        {
                            if (File.Exists(pathTemporary))
                            {
                                File.Delete(pathTemporary);
                            }
                        }
                        catch(Exception ex)
                        {
                            logger.Error(ex.Message, ex);
                        }
                    }
                }
                else
                {
                    try
                    {
                        // A bitmap too large for GDI+ surfaces as an ArgumentException with the
                        // image-too-large message.
                        mapaPlot = new Bitmap(rectangleToRenderWidth, rectangleToRenderHeight);
                        // ReSharper disable AssignNullToNotNullAttribute
                        if (dpi.HasValue) mapaPlot.SetResolution(dpi.Value, dpi.Value);
                        // ReSharper restore AssignNullToNotNullAttribute

                    }
                    catch (Exception ex)
                    {
                        throw new ArgumentException(Properties.Resources.ImageTooLargeException, ex);
                    }

                    using (Graphics gdest = Graphics.FromImage(mapaPlot))
                    {
                        for (int yDiv = 0; yDiv < heightDiv; yDiv++)
                        {
                            for (int xDiv = 0; xDiv < widthDiv; xDiv++)
                            {
                                // Tiles run from the top-left. Column xDiv starts xDiv tile widths
                                // right of MinX, and row yDiv ends yDiv tile heights below MaxY;
                                // the last column and row are clamped to the box.
                                MgEnvelope mgEnvelope = new MgEnvelope(boundingCube.MinX + xDiv * tileWidth,
                                                                       Math.Max(boundingCube.MaxY - yDiv * tileHeight - tileHeight, boundingCube.MinY),
                                                                       Math.Min(boundingCube.MinX + xDiv * tileWidth + tileWidth, boundingCube.MaxX),
                                                                       boundingCube.MaxY - yDiv * tileHeight);
                                MgByteReader Reader = renderingService.RenderMap(mgMap,
                                                                                 mgSelection,
                                                                                 mgEnvelope,
                                                                                 Math.Min(rectangleToRenderWidth - xDiv * MAX_TILE_WIDTH, MAX_TILE_WIDTH),
                                                                                 Math.Min(rectangleToRenderHeight - yDiv * MAX_TILE_HEIGHT, MAX_TILE_HEIGHT),
                                                                                 mgBackgroundColor,
                                                                                 "PNG",
                                                                                 false);

                                string pathTemporary = string.Format(@"{0}{1}.png", Path.GetTempPath(), Guid.NewGuid());
                                try
                                {
                                    try
                                    {
                                        Reader.ToFile(pathTemporary);
                                    }
                                    catch (Exception excep)
                                    {
                                        logger.Error("Error occured when store the picture to the temp folder", excep);
                                        throw;
                                    }

                                    using (Bitmap source = new Bitmap(pathTemporary))
                                    {
                                        if (dpi.HasValue) source.SetResolution(dpi.Value, dpi.Value);
                                        // Each tile is pasted at its column and row times the full
                                        // tile size, matching the envelope offsets.
                                        gdest.DrawImage(source, MAX_TILE_WIDTH * xDiv, MAX_TILE_HEIGHT * yDiv);
                                    }
                                }
                                finally
                                {
                                    try
                                    {
                                        if (File.Exists(pathTemporary))
                                        {
                                            File.Delete(pathTemporary);
                                        }
                                    }
                                    catch(Exception ex)
                                    {
                                        logger.Error(ex.Message, ex);
                                    }
                                }
                            }
                        }
                    }
                }

                if (rotationRadiansCCW != 0)
                {
                    // Converting radians to degrees keeps the sign. Graphics.RotateTransform turns
                    // positive angles clockwise on screen, where Y grows downward.
                    double rotationDegreesCW = Conversion.FromUnitToUnit(rotationRadiansCCW, MeasuringUnit.Radian, MeasuringUnit.Degree);

                    using (Bitmap normalized = GetNormalizedCropCopy(mapaPlot, canvasSize, rotationDegreesCW, dpi))
                    {
                        // The result is two pixels smaller in each direction, and the source is
                        // drawn at (-1,-1), so a one-pixel edge is dropped all around.
                        coverPlot = new Bitmap(normalized.Width - 2, normalized.Height - 2);
                        // ReSharper disable AssignNullToNotNullAttribute
                        if (dpi.HasValue) coverPlot.SetResolution(dpi.Value, dpi.Value);
                        // ReSharper restore AssignNullToNotNullAttribute

                        using (Graphics destT = Graphics.FromImage(coverPlot))
                        {
                            destT.DrawImage(normalized, new Rectangle(-1, -1, normalized.Width, normalized.Height));
                        }
                    }
                }
                else
                {
                    // The unrotated image gets the same one-pixel trim, so both paths return
                    // images of matching size.
                    coverPlot = new Bitmap(mapaPlot.Width - 2, mapaPlot.Height - 2);
                    // ReSharper disable AssignNullToNotNullAttribute
                    if (dpi.HasValue) coverPlot.SetResolution(dpi.Value, dpi.Value);
                    // ReSharper restore AssignNullToNotNullAttribute

                    using (Graphics destT = Graphics.FromImage(coverPlot))
                    {
                        destT.DrawImage(mapaPlot, new Rectangle(-1, -1, mapaPlot.Width, mapaPlot.Height));
                    }
                }
            }
            finally
            {
                if (mapaPlot != null)
                {
                    mapaPlot.Dispose();
                }
            }
            return coverPlot;
        }

        /// <summary>
        /// Rotates the source about its center into a buffer of the same size, clipping corners
        /// that fall outside. It then centers that buffer on a new canvas-sized bitmap. For a 1000
        /// by 800 source on a 900 by 700 canvas, the buffer is drawn at (-50,-50), cutting the
        /// excess evenly on both sides.
        /// </summary>
        private static Bitmap GetNormalizedCropCopy(Image source, Size canvasSize, double degrees, int? dpi)
        {
            using (Bitmap buffer = new Bitmap(source.Width, source.Height))
            {
                if (dpi.HasValue) buffer.SetResolution(dpi.Value, dpi.Value);
                using (Graphics g = Graphics.FromImage(buffer))
                {
                    PointF center = new PointF(source.Width / 2.0F, source.Height / 2.0F);
                    // Moving the origin to the center before rotating makes the turn happen about
                    // the image center, not its corner.
                    g.TranslateTransform(center.X, center.Y);
                    g.RotateTransform((float)degrees);
                    g.DrawImage(source, new PointF(-center.X, -center.Y));
                }

                // The cropping results in a variable size image. In order to obtain unaffected display 
                // sizes, normalize it to the original.
                Bitmap normalized = new Bitmap(canvasSize.Width, canvasSize.Height);
                // ReSharper disable AssignNullToNotNullAttribute
                if (dpi.HasValue) normalized.SetResolution(dpi.Value, dpi.Value);
                // ReSharper restore AssignNullToNotNullAttribute
                
                using (Graphics g = Graphics.FromImage(normalized))
                {
                    g.DrawImage(buffer, new PointF(canvasSize.Width / 2.0F - (source.Width / 2.0F), canvasSize.Height / 2.0F - (source.Height / 2.0F)));
                }
                return normalized;
            }
        }

        #endregion

        #region LineStringStyle Class

        /// <summary>
        /// Class LineStringStyle
        /// </summary>
        public class LineStringStyle
        {
            /// <summary>
            /// Initializes a new instance of the LineStringStyle class.
            /// </summary>
            public LineStringStyle()
            {
                // The defaults start ID at 0, so the first rule added by either style update uses
                // StyleID 1. The strings are copied as they are into the rule's LineStyle, Color
                // and Unit elements.
                ID = 0;
                Pattern = "Solid";
                Thickness = 0;
                Color = "FF0000";
                Unit = "Points";
            }

            #region Properties

            /// <summary>
            /// Gets or sets the ID.
            /// </summary>
            /// <value>The ID.</value>
            public int ID { get; set; }

            /// <summary>
            /// Gets or sets the pattern.
            /// </summary>
            /// <value>The pattern.</value>
            public string Pattern { get; set; }

            /// <summary>
            /// Gets or sets the thickness.
            /// </summary>
            /// <value>The thickness.</value>
            public double Thickness { get; set; }

            /// <summary>
            /// Gets or sets the color.
            /// </summary>
            /// <value>The color.</value>
            public string Color { get; set; }

            /// <summary>
            /// Gets or sets the unit.
            /// </summary>
            /// <value>The unit.</value>
            public string Unit { get; set; }

            #endregion
        }

        #endregion
    }
}
