/*
 * Handles a URL-invoked ZOOM task that loads features by id, may highlight and mark them, and
 * makes the browser viewer zoom to them. Execute computes the features' bounding box. It then
 * chooses between zooming by factor or to an area (when FACTOR is given or SCALE is absent) and
 * zooming to an explicit SCALE. The zoom is not done on the server. The private zoom methods
 * append JavaScript through mApplication.Web that calls TB_ZoomToView in the viewer's map frame. A
 * MapGuide session id and an optional map name come from SharedValues; a missing map name is
 * derived from the workspace's web layout resource.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using System.IO;
using System.Xml.XPath;
using System.Text.RegularExpressions;
using Renritor.Forms;
using Renritor.Graphic;
using Renritor.Data;
using static Renritor.Map.MapLogic;
using Renritor.Web.App.Properties;
using Renritor.Web;
using OSGeo.MapGuide;
using Renritor.Web.App.URLInvoking.Validation;

namespace Renritor.Web.App.URLInvoking.Tasks
{
    public class ZoomViaFIDTask : AbstractTask
    {
        #region Constants

        private const string TASK_NAME = "ZOOM";

        private const string PARAMETER_FIDS = "FIDS";
        private const string PARAMETER_FACTOR = "FACTOR";
        private const string PARAMETER_SCALE = "SCALE";
        private const string PARAMETER_HIGHLIGHT = "HIGHLIGHT";
        private const string PARAMETER_MARK = "MARK";

        /// <summary>
        /// These keys are looked up in mApplication.SharedValues. The session id is required; the
        /// map name is optional.
        /// </summary>
        private const string SHARED_VALUE_MG_SESSION_ID = "MgSessionId";
        private const string SHARED_VALUE_MG_MAP_NAME = "MgMapName";

        /// <summary>
        /// Used when FACTOR is absent. The field is public and static, so a change affects every
        /// instance.
        /// </summary>
        public static double DEFAULT_FACTOR = 2;

        /// <summary>
        /// When width and height are both below this value, the box counts as having zero size, as
        /// with a single point feature.
        /// </summary>
        private const double ZERO_TALERANCE = 1e-7;
        #endregion

        #region Constructors

        /// <summary>
        /// 构造
        /// </summary>
        /// <param name="application"></param>
        public ZoomViaFIDTask(Application application)
            : this(application, true)
        { }

        public ZoomViaFIDTask(Application application, bool registered)
            : base(application)
        {
            if (registered)
            {
                this.RegisterSelf();
            }
        }
        #endregion

        #region Abstract members implement
        /// <summary>
        /// <see cref="AbstractTask.Name"/>
        /// </summary>
        public override string Name
        {
            get
            {
                return ZoomViaFIDTask.TASK_NAME;
            }
        }

        /// <summary>
        /// <see cref="AbstractTask.ValidateParameter"/>
        /// </summary>
        public override string ValidateParameter(NameValueCollection parameters)
        {
            // FIDS is required. All problems in this validator are returned as messages, not
            // thrown.
            if (string.IsNullOrEmpty(parameters[ZoomViaFIDTask.PARAMETER_FIDS]))
            {
                return string.Format(
                    Properties.Resources.Exception_ShouldHaveOneOfParameters,
                    ZoomViaFIDTask.PARAMETER_FIDS);
            }
            // FIDS must be a list of longs, because Execute parses it with ParseLong.
            if (!StringValidations.IsList(parameters[ZoomViaFIDTask.PARAMETER_FIDS],
                ZoomViaFIDTask.LIST_STRING_SPLITTER, 
                StringValidations.IsLong))
            {
                return string.Format(
                    Properties.Resources.Exception_WrongParameterValue,
                    parameters[ZoomViaFIDTask.PARAMETER_FIDS],
                    ZoomViaFIDTask.PARAMETER_FIDS);
            }
            if (!StringValidations.IsEmptyOrValid(parameters[ZoomViaFIDTask.PARAMETER_FACTOR],
                StringValidations.IsDouble))
            {
                return string.Format(
                    Properties.Resources.Exception_WrongParameterValue,
                    parameters[ZoomViaFIDTask.PARAMETER_FACTOR],
                    ZoomViaFIDTask.PARAMETER_FACTOR);
            }
            // SCALE is validated only when FACTOR is empty. With FACTOR present, Execute takes the
            // factor branch and never parses SCALE.
            if (!StringValidations.IsEmptyOrValid(parameters[ZoomViaFIDTask.PARAMETER_SCALE],
                    StringValidations.IsDouble) && string.IsNullOrEmpty(parameters[ZoomViaFIDTask.PARAMETER_FACTOR]))
            {
                return string.Format(
                    Properties.Resources.Exception_WrongParameterValue,
                    parameters[ZoomViaFIDTask.PARAMETER_SCALE],
                    ZoomViaFIDTask.PARAMETER_SCALE);
            }
            // HIGHLIGHT must pass IsBool when present, because Execute hands it to bool.Parse.
            if (!StringValidations.IsEmptyOrValid(parameters[ZoomViaFIDTask.PARAMETER_HIGHLIGHT],
                StringValidations.IsBool))
            {
                return string.Format(
                    Properties.Resources.Exception_WrongParameterValue,
                    parameters[ZoomViaFIDTask.PARAMETER_HIGHLIGHT],
                    ZoomViaFIDTask.PARAMETER_HIGHLIGHT);
            }
            // MARK must pass IsBool when present, because Execute hands it to bool.Parse.
            if (!StringValidations.IsEmptyOrValid(parameters[ZoomViaFIDTask.PARAMETER_MARK],
                StringValidations.IsBool))
            {
                return string.Format(
                    Properties.Resources.Exception_WrongParameterValue,
                    parameters[ZoomViaFIDTask.PARAMETER_MARK],
                    ZoomViaFIDTask.PARAMETER_MARK);
            }
            return string.Empty;
        }

        /// <summary>
        /// <see cref="AbstractTask.Execute"/>
        /// </summary>
        public override bool Execute(NameValueCollection parameters)
        {
            Renritor.Forms.Document document = this.Document(parameters[PARAMETER_DOC]);
            // Marking is off unless MARK is given and parses as true.
            bool mark = false;
            if (!string.IsNullOrEmpty(parameters[PARAMETER_MARK]))
            {
                mark = bool.Parse(parameters[PARAMETER_MARK]);
            }
            long[] fids = ParseLong(parameters[PARAMETER_FIDS], LIST_STRING_SPLITTER);
            FeatureList fl = new FeatureList(document.Connection, fids, true);
            // If none of the ids yields a feature, a message is written to the map, and nothing is
            // highlighted, marked or zoomed.
            if (fl.Count == 0)
            {
                document.Map.WriteMessage(Properties.Resources.Exception_NoAvailableFeature);
                return PASS_TO_OTHERS;
            }
            BoundingCube bounds = new BoundingCube();
            // Features without geometry are skipped, so only features with geometry widen the
            // bounds.
            foreach (Feature f in fl)
            {
                if (f.Geometry != null)
                {
                    bounds.UpdateBounds(f.Geometry.Bounds);
                }
            }
            if (!string.IsNullOrEmpty(parameters[PARAMETER_HIGHLIGHT])
                && bool.Parse(parameters[PARAMETER_HIGHLIGHT]))
            {
                // Highlighting uses the requested ids, not the loaded list, in Replace mode.
                document.Map.HighlightFeatures(fids, HighlightModes.Replace, false);
            }
            if (mark)
            {
                // ToList snapshots the features whose class type is not Line, Polygon or Point.
                // This keeps fl unchanged while the query is still enumerating it; those features
                // are then removed.
                foreach (var f in fl.Where(f=>f.FeatureClass.Type!=FeatureClassType.Line
                    &&f.FeatureClass.Type!=FeatureClassType.Polygon
                    &&f.FeatureClass.Type!=FeatureClassType.Point).ToList())
                {
                    fl.Remove(f);
                }
                // MarkPoints is called only when some line, polygon or point feature remains. The
                // bounds were computed earlier, from every loaded feature with geometry.
                if (fl.Count > 0)
                {
                    document.Map.MarkPoints(fl, string.Empty);
                }
            }
            // Opens the named MapGuide map for this session. ZOOMToFactor and ZoomToArea may read
            // its ViewScale, display size and DPI.
            MgResourceService rs = this.GetResourceService();
            string mapName = this.GetMapName(rs);
            MgMap map = new MgMap();
            map.Open(rs, mapName);
            double lbounds_width = bounds.Width;
            double lbounds_height = bounds.Height;
            Point lbounds_center = bounds.CenterPoint;
            double factor = DEFAULT_FACTOR;
            // The factor branch runs when FACTOR is given or SCALE is absent. Only SCALE without
            // FACTOR reaches the scale branch.
            if (!string.IsNullOrEmpty(parameters[PARAMETER_FACTOR])
                || string.IsNullOrEmpty(parameters[PARAMETER_SCALE]))
            {
                if (!string.IsNullOrEmpty(parameters[PARAMETER_FACTOR]))
                {
                    factor = double.Parse(parameters[PARAMETER_FACTOR]);
                }
                // A zero-size box cannot be scaled by area, so the current view scale is
                // multiplied by factor instead.
                if (Math.Abs(lbounds_width) < ZERO_TALERANCE
                    && Math.Abs(lbounds_height) < ZERO_TALERANCE)
                {
                    this.ZOOMToFactor(lbounds_center.X, lbounds_center.Y, factor, map, mapName);
                }
                else
                {
                    // Example: a 100 by 50 box with factor 2 asks the viewer to show 200 by 100
                    // around the box centre.
                    this.ZoomToArea(lbounds_center.X, lbounds_center.Y, lbounds_width * factor, lbounds_height * factor, map, mapName);
                }
            }
            else
            {
                // SCALE is used as given, centred on the bounds.
                double scale = double.Parse(parameters[PARAMETER_SCALE]);
                this.ZOOMToScale(lbounds_center.X, lbounds_center.Y, scale, mapName);
            }
            return PASS_TO_OTHERS;
        }
        #endregion

        #region Instance private
        /// <summary>
        /// 缩放
        /// </summary>
        /// <param name="centerX"></param>
        /// <param name="centerY"></param>
        /// <param name="factor"></param>
        /// <param name="map"></param>
        /// <param name="mapName"></param>
        private void ZOOMToFactor(double centerX, double centerY, double factor, MgMap map, string mapName)
        {
            // InvariantCulture keeps '.' as the decimal separator, so numbers written into the
            // script stay valid JavaScript whatever the server culture.
            System.Globalization.CultureInfo ci = System.Globalization.CultureInfo.InvariantCulture;
            // The Ajax viewer reads the current scale in the browser. The other viewer type gets
            // map.ViewScale times factor, computed on the server.
            if (this.mApplication.Web.WebViewerType == WebViewerType.Ajax)
            {
                // Doubled braces in the format string produce literal JavaScript braces. The
                // script looks up the window named Main plus the session id, takes its frames[1],
                // and zooms only if getViewerStatus(0) is truthy.
                this.mApplication.Web.AddJavaScriptCode(
                    string.Format(
                    ("\r\n" +
"var MainWindow=window.open('','Main{0}');\r\n" +
"var MapWindow=MainWindow.frames[1];\r\n" +
"if (MapWindow.getViewerStatus(0)){{\r\n" +
"\tMapWindow.TB_MGMapName='{1}';\r\n" +
"\tvar currentScale = MapWindow.GetScale();\r\n" +
"\tMapWindow.TB_ZoomToView({2},{3},currentScale*{4},true);\r\n" +
"}}\r\n"),
                    this.mApplication.SessionId, mapName, centerX.ToString(ci), centerY.ToString(ci), factor.ToString(ci)));
            }
            else
            {
                this.mApplication.Web.AddJavaScriptCode(
                    string.Format(("\r\n" +
"var MainWindow=window.open('','Main{0}');\r\n" +
"var MapWindow=MainWindow.frames[1];\r\n" +
"if (MapWindow.getViewerStatus(0)){{\r\n" +
"\tMapWindow.TB_MGMapName='{1}';\r\n" +
"\tMapWindow.TB_ZoomToView({2},{3},{4},true);\r\n" +
"}}\r\n"),
                    this.mApplication.SessionId, mapName, centerX.ToString(ci), centerY.ToString(ci), (map.ViewScale * factor).ToString(ci)));
            }
        }

        /// <summary>
        /// 缩放到比例尺
        /// </summary>
        /// <param name="centerX"></param>
        /// <param name="centerY"></param>
        /// <param name="scale"></param>
        /// <param name="mapName"></param>
        private void ZOOMToScale(double centerX, double centerY, double scale, string mapName)
        {
            System.Globalization.CultureInfo ci = System.Globalization.CultureInfo.InvariantCulture;
            // Passes the requested scale unchanged, with no branch on viewer type.
            this.mApplication.Web.AddJavaScriptCode(
                  string.Format(
                    ("\r\n" +
"var MainWindow=window.open('','Main{0}');\r\n" +
"var MapWindow=MainWindow.frames[1];\r\n" +
"if (MapWindow.getViewerStatus(0)){{\r\n" +
"\tMapWindow.TB_MGMapName='{1}';\r\n" +
"\tMapWindow.TB_ZoomToView({2},{3},{4},true);\r\n" +
"}}\r\n"),
                    this.mApplication.SessionId, mapName, centerX.ToString(ci), centerY.ToString(ci), scale.ToString(ci)));
        }

        /// <summary>
        /// 缩放到指定区域
        /// </summary>
        ///<param name="centerX"></param>
        ///<param name="centerY"></param>
        /// <param name="width"></param>
        /// <param name="height"></param>
        /// <param name="map"></param>
        /// <param name="mapName"></param>
        private void ZoomToArea(double centerX,double centerY,double width, double height, MgMap map, string mapName)
        {
            System.Globalization.CultureInfo ci = System.Globalization.CultureInfo.InvariantCulture;
            // The Ajax branch computes the new scale in the browser from the map frame's size and
            // current scale, then returns. The server-side computation below therefore runs only
            // for the other viewer type.
            if (this.mApplication.Web.WebViewerType == WebViewerType.Ajax)
            {
                this.mApplication.Web.AddJavaScriptCode(
                    string.Format(
                    ("\r\n" +
"var MainWindow=window.open('','Main{0}');\r\n" +
"var MapWindow=MainWindow.frames[1];\r\n" +
"if (MapWindow.getViewerStatus(0)){{\r\n" +
"\tMapWindow.TB_MGMapName='{1}';\r\n" +
"\tvar mcsW=MapWindow.GetMapWidth();\r\n" +
"\tvar mcsH=MapWindow.GetMapHeight();\r\n" +
"\tvar curScale=MapWindow.GetScale();\r\n" +
"\tvar newW = {2};\r\n" +
"\tvar newH = {3};\r\n" +
"\tvar scale=0;if((newW/mcsW)>=(newH/mcsH))scale=curScale*newW/mcsW;else scale=curScale*newH/mcsH;\r\n" +
"\tMapWindow.TB_ZoomToView({4},{5},scale,true);\r\n" +
"}}\r\n"),
                    this.mApplication.SessionId, mapName, width.ToString(ci), height.ToString(ci), centerX.ToString(ci), centerY.ToString(ci)));
                return;
            }

            double curScale = map.ViewScale;

            double physicalWidthPixels = map.DisplayWidth;
            double physicalHeightPixels = map.DisplayHeight;

            double dpi = map.GetDisplayDpi();

            // 1/0.0254 is inches per metre, so metersPerDevicePixel works out to 0.0254/dpi, about
            // 0.000265 at 96 dpi.
            double inchPerMeter = 1 / 0.0254;
            double metersPerDevicePixel = 1 / (inchPerMeter * dpi);

            double devicePixConvFactor = curScale * metersPerDevicePixel;

            // This is the display's extent at the current scale, treating one map unit as one
            // metre.
            double physicalWidthMu = devicePixConvFactor * physicalWidthPixels;
            double physicalHeightMu = devicePixConvFactor * physicalHeightPixels;

            // The larger ratio wins so that the whole area fits. Example: scale 10000 at 96 dpi on
            // an 800-pixel width gives about 2116.7 units; a width of 4233.3 gives ratio 2 and a
            // scale of 20000.
            double scale = curScale * Math.Max((width / physicalWidthMu), (height / physicalHeightMu));

            this.mApplication.Web.AddJavaScriptCode(
                    string.Format(
                    ("\r\n" +
"var MainWindow=window.open('','Main{0}');\r\n" +
"var MapWindow=MainWindow.frames[1];\r\n" +
"if (MapWindow.getViewerStatus(0)){{\r\n" +
"\tMapWindow.TB_MGMapName='{1}';\r\n" +
"\tMapWindow.TB_ZoomToView({2},{3},{4},true);\r\n" +
"}}\r\n"),
                    this.mApplication.SessionId, mapName, centerX.ToString(ci), centerY.ToString(ci),
                    scale.ToString(ci)));
        }

        /// <summary>
        /// 获取资源服务
        /// </summary>
        /// <returns></returns>
        private MgResourceService GetResourceService()
        {
            // Without a session id in SharedValues, no site connection is opened and the call
            // throws.
            if (string.IsNullOrEmpty(
                this.mApplication.SharedValues.GetValue(
                    ZoomViaFIDTask.SHARED_VALUE_MG_SESSION_ID)))
            {
                throw new URLInvoking.URLInvokingException(Properties.Resources.Exception_NoMgSession);
            }
            MgUserInformation ui = new MgUserInformation(
                this.mApplication.SharedValues.GetValue(
                ZoomViaFIDTask.SHARED_VALUE_MG_SESSION_ID));
            // Each call opens a new site connection for the session and creates the resource
            // service from it.
            MgSiteConnection sc = new MgSiteConnection();
            sc.Open(ui);
            return (MgResourceService)sc.CreateService(MgServiceType.ResourceService);
        }

        private string GetMapName(MgResourceService mgResourceService)
        {
            // A map name in SharedValues takes precedence. Resources are read only when it is
            // missing.
            string mapName = this.mApplication.SharedValues.GetValue(ZoomViaFIDTask.SHARED_VALUE_MG_MAP_NAME);
            if (string.IsNullOrEmpty(mapName))
            {
                // The WebLayout id's suffix, ignoring case, picks the lookup. Any other suffix
                // leaves mapName empty.
                if (Regex.IsMatch(this.mApplication.Workspace.WebLayout, @"weblayout$", RegexOptions.IgnoreCase))
                {
                    MgResourceIdentifier wli = new MgResourceIdentifier(this.mApplication.Workspace.WebLayout);
                    MgWebLayout wl = new MgWebLayout(mgResourceService, wli);
                    MgResourceIdentifier mdi = new MgResourceIdentifier(wl.GetMapDefinition());
                    // Uses the name part of the map definition identifier taken from the web
                    // layout.
                    mapName = mdi.GetName();
                }
                else if (Regex.IsMatch(this.mApplication.Workspace.WebLayout, @"applicationdefinition$", RegexOptions.IgnoreCase))
                {
                    MgResourceIdentifier adi = new MgResourceIdentifier(this.mApplication.Workspace.WebLayout);
                    // Reads the application definition's content as a string and parses it as XML.
                    MgByteReader mbr = mgResourceService.GetResourceContent(adi);
                    string appDefinition = mbr.ToString();
                    if (!string.IsNullOrEmpty(appDefinition))
                    {
                        XPathDocument xpd = new XPathDocument(new StringReader(appDefinition));
                        XPathNavigator xpdNav = xpd.CreateNavigator();
                        XPathNodeIterator mapId = xpdNav.Select(@"/ApplicationDefinition/WidgetSet/MapWidget/MapId");
                        // This branch runs only with exactly one MapId. With none or several,
                        // mapName stays empty and the exception below is thrown.
                        if (mapId.Count <= 1 && mapId.MoveNext())
                        {
                            string mapID = mapId.Current.Value;
                            // Takes the first MapSet ResourceId that contains the MapId as a
                            // substring, and uses its name.
                            XPathNodeIterator mapSet = xpdNav.Select(@"/ApplicationDefinition/MapSet/MapGroup/Map/Extension/ResourceId");
                            while (mapSet.MoveNext())
                            {
                                string resourceId = mapSet.Current.Value;
                                if (!string.IsNullOrEmpty(resourceId)
                                    && resourceId.Contains(mapID))
                                {
                                    MgResourceIdentifier mapres = new MgResourceIdentifier(resourceId);
                                    mapName = mapres.GetName();
                                    break;
                                }
                            }
                        }
                    }
                }
            }
            // Reached with an empty name when every lookup failed. The method throws rather than
            // return an empty map name.
            if (string.IsNullOrEmpty(mapName))
            {
                throw new URLInvoking.URLInvokingException(Properties.Resources.Exception_CanNotFindMapName);
            }
            return mapName;
        }
        #endregion
    }
}
