/*
 * Lets users create named drawing layers on a MapGuide map in DimensionLine or Marking mode and
 * digitize lines and points in the browser. The results are stored as features in per-session SDF
 * feature sources, together with arrows, length labels and offset texts. Each mode's layer list
 * and settings live in ASP.NET Session, under keys that begin with Dimensioning_ followed by the
 * MapGuide session id. Postbacks carry client results in the hidden dimensionInfo field, which
 * Page_Load parses before the button handlers run. Each map change opens a site connection and the
 * MgMap, writes features or layer definitions, saves the map and asks the client to refresh.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Xml;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using OSGeo.MapGuide;
using log4net;

/// <summary>
/// Summary description for DimensioningInner.
/// </summary>
public class DimensioningInner : BasePage, System.Web.SessionState.IRequiresSessionState
{
    #region inner class define

    /// <summary>
    /// LineString Style
    /// </summary>
    public class LineStringStyle
    {
        /// <summary>
        /// Every style starts as a solid, zero-thickness, opaque-black line measured in meters. On
        /// this page only this constructor and DimensioningSettings.Assign set thickness and unit,
        /// so CreateLineStringLayer writes these defaults into the Thickness and Unit elements of
        /// each new line layer definition.
        /// </summary>
        public LineStringStyle()
        {
            ID = 0;
            pattern = "Solid";
            thickness = 0.0;
            // FillDimensioningSettings assigns color strings to the color drop-downs as
            // SelectedValue, so this default has to be one of the item values listed there.
            color = "FF000000";
            unit = "Meters";
        }

        public int ID;
        public string pattern;
        public double thickness;
        public string color;    //The color in format AABBGGRR where AA is an optional transparency value
        public string unit;
    }

    /// <summary>
    /// Draw layer's dimensioning setting
    /// </summary>
    public class DimensioningSettings
    {
        /// <summary>
        /// Defaults for a fresh mode are snapping on with a 5 meter snap radius, label text size 1
        /// and opaque black text. Page_Load stores one instance per mode in Session the first time
        /// a session reaches the page.
        /// </summary>
        public DimensioningSettings()
        {
            needSnap = true;
            snapRatio = 5;
            textSize = 1;
            textColor = "FF000000";
            lineStyle = new LineStringStyle();
        }

        /// <summary>
        /// Copies each value and writes into this object's existing lineStyle instead of taking
        /// other's reference, so afterwards the two settings objects keep separate LineStringStyle
        /// instances. This matters because RetrieveDimensioningSetting and FillDimensioningSettings
        /// edit the per-mode session settings in place, while each DimensionLayer keeps its own
        /// copy. A null argument throws NullReferenceException on the first line.
        /// </summary>
        public void Assign(DimensioningSettings other)
        {
            needSnap = other.needSnap;
            snapRatio = other.snapRatio;
            textSize = other.textSize;
            textColor = other.textColor;
            lineStyle.ID = other.lineStyle.ID;
            lineStyle.color = other.lineStyle.color;
            lineStyle.pattern = other.lineStyle.pattern;
            lineStyle.thickness = other.lineStyle.thickness;
            lineStyle.unit = other.lineStyle.unit;
        }

        /// <summary>
        /// When true, InsertLineString and InsertOrthoLine move digitized points onto nearby
        /// vertices of visible library layers and draw snap circles around the results.
        /// </summary>
        public bool needSnap;
        /// <summary>
        /// Snap radius in meters. FindSnapPoints uses it as the search radius and InsertCircle as
        /// the drawn circle radius, both after ConvertMetersToCoordinateSystemUnits. For example, 5
        /// in a map measured in feet becomes about 16.4 map units.
        /// </summary>
        public double snapRatio;
        /// <summary>
        /// Written into the SizeY elements of the label and text layer definitions. Half of it is
        /// also the label offset passed to AdjustLabelCoordinate, applied in map units without
        /// conversion, so a size of 4 moves a dimension label 2 map units off its line.
        /// </summary>
        public int textSize;
        public string textColor;
        public LineStringStyle lineStyle;
    }

    /// <summary>
    /// Dimension layer
    /// </summary>
    public class DimensionLayer
    {
        /// <summary>
        /// Groups the map layer names that together form one user-named drawing layer, plus that
        /// layer's own copy of the settings. Only btnNew_Click sets the label layer name, and only
        /// in DimensionLine mode; in Marking mode it stays null and lookups by that name find
        /// nothing.
        /// </summary>
        public DimensionLayer()
        {
            settings = new DimensioningSettings();
            lineLayerName = null;
            assistantLayerName = null;
        }

        /// <summary>
        /// The code on this page changes a layer's settings only through Setting.Assign, which
        /// keeps the object this property returns.
        /// </summary>
        public DimensioningSettings Setting
        {
            get { return settings; }
            set { settings = value; }
        }

        /// <summary>
        /// Name of the line string layer that holds the digitized lines; it is also the first
        /// definition UpdateLayerStyle edits.
        /// </summary>
        public string LineLayerName
        {
            get { return lineLayerName; }
            set { lineLayerName = value; }
        }

        /// <summary>
        /// Name of the helper layer paired with the line layer: the arrowhead polygon layer in
        /// DimensionLine mode, or the marking text layer in Marking mode.
        /// </summary>
        public string AssistantLayerName
        {
            get { return assistantLayerName; }
            set { assistantLayerName = value; }
        }
        /// <summary>
        /// Name of the dimension length label layer; it is null for Marking layers.
        /// </summary>
        public string LabelLayerName
        {
            get { return labelLayerName; }
            set { labelLayerName = value; }
        }

        private DimensioningSettings settings;
        private string lineLayerName;
        private string assistantLayerName;
        private string labelLayerName;
    }

    #endregion

    #region Controls

    protected RadioButtonList rblLineMarking;
    protected Label Label1;
    protected DropDownList listDrawlayers;
    protected Button btnDelete;
    protected Button btnNew;
    protected Label Label2;
    protected Label lblSnap;
    protected CheckBox ckbSnap;
    protected Label lblSnapRatio;
    protected TextBox tbSnapRatio;
    protected RequiredFieldValidator rfvSnapRatio;
    protected CompareValidator cvSnapRatio;
    protected Label lblPattern;
    protected DropDownList listPattern;
    protected Label lblColor;
    protected DropDownList listColor;
    protected Label lblTextColor;
    protected DropDownList listTextColor;
    protected Label lblTextSize;
    protected TextBox tbTextSize;
    protected RequiredFieldValidator rfvTextSize;
    protected RangeValidator rvTextSize;
    protected Button btnSave;
    protected Button btnClearObjects;
    protected Button btnDigitize;
    /// <summary>
    /// Two-way channel with the client script. It holds either the new layer name typed into the
    /// InquireLayerName prompt, or a comma-separated digitizing result such as a LineString or
    /// Point message, which ParseDigitizeInfo reads on the next postback. The server clears it
    /// after each handled message so the message is not posted again.
    /// </summary>
    protected HtmlInputHidden dimensionInfo;
    /// <summary>
    /// Carries the client's marking state. Page_Load copies the posted value into markingMode and
    /// resets the field to None at once. DrawMarkingLine and InsertOrthoLine set it to NeedToMark
    /// for the response, and ParseDigitizeInfo accepts a Point message only when the posted value
    /// was Marked.
    /// </summary>
    protected HtmlInputHidden dimensionMode;
    protected HtmlForm frmDimensioning;

    #endregion

    #region Field

    /// <summary>
    /// Errors caught in Page_Load are logged here; the other handlers report errors only to the
    /// client status line through WriteMessageToCommandline.
    /// </summary>
    private static readonly ILog logger = LogManager.GetLogger(typeof(DimensioningInner));
    /// <summary>
    /// Shared by FindSnapPoints and the Find*SnapPoint helpers. FindSnapPoints resets it to the
    /// snap radius for each input point, and each helper lowers it whenever it finds a strictly
    /// closer vertex. The best distance therefore carries across all features and layers searched
    /// for that point.
    /// </summary>
    private double minDistance;
    /// <summary>
    /// Arrowhead base corners written by GetTriangleCoord and read right afterwards by
    /// DrawDimensionLineArrows; they hold only the most recent arrow.
    /// </summary>
    private double triangleP1X;
    private double triangleP1Y;
    private double triangleP2X;
    private double triangleP2Y;
    /// <summary>
    /// Row of arrowPoints that is the current arrow tip: 0 for the line's start, 1 for its end.
    /// SetPointIndex sets it and GetTriangleCoord reads it, so SetPointIndex must run first for
    /// each arrow.
    /// </summary>
    private int pointIndex;
    /// <summary>
    /// Cache for MGSessionID within one request; the page object is built anew for every request,
    /// so the id is looked up again each time.
    /// </summary>
    private string mgSessionId;
    /// <summary>
    /// Selects which session layer list and settings object the helpers use. Page_Load overwrites
    /// it from rblLineMarking on every request, and the code compares it case-sensitively against
    /// DimensionLine and Marking.
    /// </summary>
    private string currentMode = "DimensionLine";
    private string mMapName;
    /// <summary>
    /// Posted value of dimensionMode for this request, captured in Page_Load before the field is
    /// reset.
    /// </summary>
    private string markingMode = "None";

    /// <summary>
    /// Upper limit on the length of the trimmed user name checked in btnNew_Click. The map layer
    /// name adds the Dimensioning_ prefix, the session id and the mode to that name.
    /// </summary>
    private const int maxLenOfLayerName = 50;

    // In meters
    private const double TriangleLength = 1.0;
    /// <summary>
    /// Angle between the line and each side of an arrowhead: 20 degrees in radians, about 0.349.
    /// GetTriangleCoord also uses 20 degrees as the literal RP when it picks signs, so the two
    /// values must change together.
    /// </summary>
    private const double OffsetAngle = 20 * Math.PI / 180;
    /// <summary>
    /// Row 0 holds the start and row 1 the end of the line being dimensioned, each as X and Y;
    /// GetTriangleCoord refills it on every call.
    /// </summary>
    private double[,] arrowPoints = new double[2, 2];
    /// <summary>
    /// Well-known text of a local, non-earth coordinate system in meters. GetMapSRS returns it when
    /// the map has no SRS of its own, so feature sources and distance measures still get a
    /// coordinate system.
    /// </summary>
    private const string DEFAULT_MAP_SRS = "LOCAL_CS[\"Non-Earth (Meter)\",LOCAL_DATUM[\"Local Datum\",0],UNIT"
                                         + "[\"Meter\", 1],AXIS[\"X\",EAST],AXIS[\"Y\",NORTH]]";

    #endregion

    #region Page Properties

    /// <summary>
    /// Gets the profile.
    /// </summary>
    /// <value>The profile.</value>
    protected System.Web.Profile.DefaultProfile Profile
    {
        get { return (System.Web.Profile.DefaultProfile)Context.Profile; }
    }
    /// <summary>
    /// Gets the application instance.
    /// </summary>
    /// <value>The application instance.</value>
    protected ASP.global_asax ApplicationInstance
    {
        get
        {
            return (ASP.global_asax)Context.ApplicationInstance;
        }
    }
    /// <summary>
    /// Read on first access from the web client's shared values. A null or empty result is not
    /// cached, so each access retries the lookup; OnPreRender treats an empty value as not logged
    /// in.
    /// </summary>
    public string MGSessionID
    {
        get
        {
            if (string.IsNullOrEmpty(mgSessionId))
            {
                mgSessionId = GetSessionID();
            }

            return mgSessionId;
        }
    }

    /// <summary>
    /// For the Fusion viewer type the name is asked from the client on every access. For other
    /// viewers it is worked out once per request: open a site connection with the session id, find
    /// the map definition the web layout points to and take the name part of that resource
    /// identifier. Returns null when the session holds no web client.
    /// </summary>
    public string MapName
    {
        get
        {
            Renritor.Web.App.Client tbWebClient = (Renritor.Web.App.Client)Session["TBWeb"];
            if (tbWebClient == null)
            {
                return null;
            }
            if (tbWebClient.WebViewerType == Renritor.Forms.WebViewerType.Fusion)
            {
                mMapName = tbWebClient.GetMapName();
                return mMapName;
            }
            else if (string.IsNullOrEmpty(mMapName))
            {
                // The web tier is initialized before any connection object is created.
                this.InitializeWebTier();

                // Validate the MapGuide Session   
                MgUserInformation userInfo = new MgUserInformation(MGSessionID);

                MgSiteConnection siteConnection = new MgSiteConnection();
                siteConnection.Open(userInfo);
                MgResourceService resourceService = siteConnection.CreateService(MgServiceType.ResourceService) as MgResourceService;

                // GetMapResourceID reads the layout id from the client and resolves it to a map
                // definition resource.
                MgResourceIdentifier mapResourceID = GetMapResourceID(resourceService);
                mMapName = mapResourceID.GetName();
            }
            return mMapName;
        }
    }

    #endregion

    #region public Function

    /// <summary>
    /// Runs on every request before the control event handlers, which is why it sets currentMode
    /// and handles dimensionInfo first. The first request prepares session state and the snap
    /// circle layer and fills the controls; postbacks only parse what the client sent back.
    /// </summary>
    protected void Page_Load(object sender, System.EventArgs e)
    {
        // On a postback this is the posted selection, so handlers that run after Page_Load, such
        // as btnNew_Click and btnDigitize_Click, see the mode the user has chosen.
        currentMode = rblLineMarking.SelectedValue;

        string alertScript;

        // The registered InquireLayerName function prompts for a name and writes it into the
        // hidden dimensionInfo field. A cancelled prompt returns and an empty name shows an alert
        // instead. btnNew_Click later reads that field as the new layer name.
        if (!this.ClientScript.IsClientScriptBlockRegistered("InquireLayerName"))
        {
            alertScript = "<script type =\"text/javascript\"> ";
            alertScript += "function InquireLayerName(){";
            alertScript += string.Format(@"var layerName = window.prompt('{0}', '{1}');", Resources.Resource.DimensionPromptNewLayer, Resources.Resource.DimensionNewLayerName);
                        alertScript += "if (null == layerName) { return; }";
            alertScript += @"if (layerName == ''){";
            alertScript += string.Format(@"alert('{0}');return;", Resources.Resource.DimensionNewLayerEmpty);
            alertScript += @"} document.frmDimensioning.dimensionInfo.value = layerName;};";
            alertScript += "</script>";
            this.ClientScript.RegisterClientScriptBlock(this.GetType(), "InquireLayerName", alertScript);
        }

        Renritor.Web.App.Client tbWebClient = (Renritor.Web.App.Client)Session["TBWeb"];
        // Without the web client in session nothing else can work, so the page reports not logged
        // in and stops before any session state is created.
        if (tbWebClient == null)
        {
            WriteMessageToCommandline(Resources.Resource.ExecuteNotLogIn);
            logger.Error(Resources.Resource.ExecuteNotLogIn);
            return;
        }

        //Write Javascript references to Page
        if (!this.ClientScript.IsStartupScriptRegistered("BasicFusionScript"))
        {
            // Both branches register under the same key, so the page receives only one connector
            // script, Fusion or basic.
            if (tbWebClient.WebViewerType == Renritor.Forms.WebViewerType.Fusion)//Fusion webExtensions
            {
                StringBuilder startupScript = new StringBuilder();
                startupScript.AppendLine("<script src='MapConnectors/DimensionFusion.js' type='text/javascript'></script>");
                this.ClientScript.RegisterStartupScript(this.GetType(), "BasicFusionScript", startupScript.ToString());
            }
            else
            {
                this.ClientScript.RegisterStartupScript(this.GetType(), "BasicFusionScript", 
                    "<script src='MapConnectors/DimensionBasic.js' type='text/javascript'></script>\n");
            }
        }

        if (!IsPostBack)
        {
            if (tbWebClient.WebViewerType == Renritor.Forms.WebViewerType.Fusion)//FusionLayout
            {
                // For Fusion, the session id and map name come from the referrer's query string.
                // The lookarounds take the text between &SESSION= and &MAP, and between &MAPNAME=
                // and &seq. For example, ?a=1&SESSION=S1&MAPNAME=Map%201&seq=7 gives S1 and, after
                // decoding, Map 1. If a parameter is not preceded by & or not followed by the
                // named one, its value is empty and the block below is skipped.
                string query = Request.UrlReferrer.Query;
                MatchCollection mc = new Regex(@"(?<=&SESSION=).+(?=&MAP)").Matches(query);
                string session = mc.Count > 0 ? mc[0].Value : "";

                mc = new Regex(@"(?<=&MAPNAME=).+(?=&seq)").Matches(query);
                string mapName = mc.Count > 0 ? mc[0].Value : "";

                mapName = Server.UrlDecode(mapName);

                // Only when both values were found is the session checked and the map name given
                // to the client; otherwise MapName below uses whatever the client already holds.
                if (!string.IsNullOrEmpty(session) && !string.IsNullOrEmpty(mapName))
                {
                    //  Validate the MapGuide Session   
                    if (!tbWebClient.ValidateMGSession(session))
                    {
                        Response.Write(Resources.Resource.ExecuteNotLogIn);
                        return;
                    }

                    // The map name is registered with the map switching helper, together with the
                    // session's map list, before the client stores it.
                    Renritor.Web.App.MapSwitch.MapSwitchUtil.SetFusionMapNameForMapDefinition(mapName, (Renritor.Web.App.MapSwitch.MapInfo[])Session["TB_SESSION_MAPS"], tbWebClient);
                    tbWebClient.SetMapName(mapName);
                }
            }

            // Reading MGSessionID here also caches it for the session keys built just below.
            Session["MGSESSIONID"] = MGSessionID;

            // Get current layer list stored in session
            SortedList<string, DimensionLayer> lineLayers = (SortedList<string, DimensionLayer>)Session["Dimensioning_" + MGSessionID + "_LineLayers"];
            // The layer lists and settings are kept per ASP.NET session and per MapGuide session
            // id, and each is created only once. Layers therefore survive postbacks, and a new
            // MapGuide session starts with empty lists and default settings.
            if (null == lineLayers)
            {
                lineLayers = new SortedList<string, DimensionLayer>();
                Session["Dimensioning_" + MGSessionID + "_LineLayers"] = lineLayers;
            }

            SortedList<string, DimensionLayer> markingLayers = (SortedList<string, DimensionLayer>)Session["Dimensioning_" + MGSessionID + "_MarkingLayers"];
            if (null == markingLayers)
            {
                markingLayers = new SortedList<string, DimensionLayer>();
                Session["Dimensioning_" + MGSessionID + "_MarkingLayers"] = markingLayers;
            }

            DimensioningSettings lineSetting = (DimensioningSettings)Session["Dimensioning_" + MGSessionID + "_LineSetting"];
            if (null == lineSetting)
            {
                lineSetting = new DimensioningSettings();
                Session["Dimensioning_" + MGSessionID + "_LineSetting"] = lineSetting;
            }

            DimensioningSettings markingSetting = (DimensioningSettings)Session["Dimensioning_" + MGSessionID + "_MarkingSetting"];
            if (null == markingSetting)
            {
                markingSetting = new DimensioningSettings();
                Session["Dimensioning_" + MGSessionID + "_MarkingSetting"] = markingSetting;
            }

            try
            {
                // A MapGuide failure below is reported and ends the first load before
                // InitializeControls runs. The exception is an invalid coordinate system, which
                // only raises an alert.
                InitializeWebTier();

                // Validate the MapGuide Session   
                MgUserInformation userInfo = new MgUserInformation(MGSessionID);

                MgSiteConnection siteConnection = new MgSiteConnection();
                siteConnection.Open(userInfo);

                MgResourceService resourceService = siteConnection.CreateService(MgServiceType.ResourceService) as MgResourceService;
                MgFeatureService featureService = siteConnection.CreateService(MgServiceType.FeatureService) as MgFeatureService;

                MgMap map = new MgMap();
                map.Open(resourceService, MapName);

                // Check the dimensioning snap circle temporary layer
                // If not exist, create it
                string markingPointLayerName = "Dimensioning_SnapCircleLayer";
                // One snap circle layer serves all drawing layers of the session; it is looked up
                // by its fixed name and created only when the map lacks it.
                MgLayer markingPointLayer = GetLayerByName(map, markingPointLayerName);
                if (null == markingPointLayer)
                {
                    markingPointLayer = CreateSnapCircleLayer(resourceService, featureService, map, markingPointLayerName);
                    if (null != markingPointLayer)
                    {
                        // Index 0 is where this page puts layers that must draw above the others.
                        // The map is saved so that later requests, which reopen the map by name,
                        // see the layer.
                        map.GetLayers().Insert(0, markingPointLayer);
                        map.Save(resourceService);
                    }
                }
            }
            catch (MgInvalidCoordinateSystemException ex)
            {
                // Newlines become spaces so the message stays on one line, and
                // JavaScriptStringEncode escapes it before it goes inside the alert string. This
                // catch does not return, so the controls are still initialized.
                string message = string.Format(Resources.Resource.PleaseSpecifyCoordinateSystem, ex.Message);
                message = message.Replace("\n", " ");
                logger.Error(message, ex);
                if (!this.ClientScript.IsStartupScriptRegistered("CoordinateInvalidAlert"))
                {
                    StringBuilder startupScript = new StringBuilder();
                    startupScript.AppendLine("<script type='text/javascript'>");
                    startupScript.AppendLine("\t alert('" + HttpUtility.JavaScriptStringEncode(message) + "');");
                    startupScript.AppendLine("</script>");
                    this.ClientScript.RegisterStartupScript(this.GetType(), "CoordinateInvalidAlert", startupScript.ToString());
                }
            }
            catch (MgSessionExpiredException ex)
            {
                WriteMessageToCommandline(ex.Message);
                logger.Error(ex.Message, ex);
                return;
            }
            catch (MgException ex)
            {
                WriteMessageToCommandline(ex.Message);
                logger.Error(ex.Message, ex);
                return;
            }
            catch (Exception ex)
            {
                WriteMessageToCommandline(ex.Message);
                logger.Error(ex.Message, ex);
                return;
            }

            // Fills the validators, mode selector, layer list and setting fields from session
            // state. This happens only on the first request; after that, ASP.NET view state keeps
            // the control values.
            InitializeControls();

            // Resets the marking state sent to the client to None.
            dimensionMode.Value = "None";
        }
        else
        {
            // The posted mode is captured and the field reset, so a NeedToMark or Marked value
            // goes back to the client only when a handler sets it again during this request.
            markingMode = dimensionMode.Value;
            dimensionMode.Value = "None";
            // Process digitized point and line string
            if (dimensionInfo.Value.ToString().Length > 0)
            {
                // Parsed here, before the button handlers run. ParseDigitizeInfo clears the field
                // only when the first token is one of its keywords, so a new layer name typed into
                // the prompt is left intact for btnNew_Click.
                ParseDigitizeInfo(dimensionInfo.Value);
            }
        }
    }

    #endregion

    #region Private Functions

    /// <summary>
    /// Writes the message into the status line of the enclosing frameset, trying frame 1 first and
    /// then that frame's own frame 1. Because the registration key is fixed, only the first message
    /// of a request is shown; later calls in the same request are dropped.
    /// </summary>
    private void WriteMessageToCommandline(string message)
    {
        if (!this.ClientScript.IsStartupScriptRegistered("WriteMessageToCommandline"))
        {
            // Encoded so that quotes and line breaks in the message cannot end the JavaScript
            // string literal.
            message = HttpUtility.JavaScriptStringEncode(message);
            StringBuilder alertScript = new StringBuilder();
            alertScript.AppendLine("<script type='text/javascript'>");
            alertScript.AppendLine("if( typeof(self.top.frames[1].SetWebStatusMsg)!='undefined' && self.top.frames[1].SetWebStatusMsg != null)");
            alertScript.AppendLine("\tself.top.frames[1].SetWebStatusMsg('" + message + "');");
            alertScript.AppendLine("\t else self.top.frames[1].frames[1].SetWebStatusMsg('" + message + "');");
            alertScript.AppendLine("</script>");
            this.ClientScript.RegisterStartupScript(this.GetType(), "WriteMessageToCommandline", alertScript.ToString());
        }
    }

    /// <summary>
    /// Initinal controls of dimensioning
    /// </summary>
    private void InitializeControls()
    {
        // Control the constraint of ratio for snap circle width
        string textMinSnapRatio = Convert.ToString(0.0, CultureInfo.InvariantCulture);
        // Converting with the invariant culture gives the text 0, which the snap ratio error
        // message shows as the lower limit.
        cvSnapRatio.ErrorMessage = String.Format(Resources.Resource.DimensioningSnapRatioErrorMessage, textMinSnapRatio);
        // Control the constraint of dimensioning label text size
        rvTextSize.MinimumValue = "1";
        // The text size range runs from 1 to int.MaxValue, 2147483647, which matches the int.Parse
        // in RetrieveDimensioningSetting.
        rvTextSize.MaximumValue = int.MaxValue.ToString();
        rvTextSize.ErrorMessage = String.Format(Resources.Resource.DimensioningTextSizeErrorMessage,
                                                    rvTextSize.MinimumValue,
                                                    rvTextSize.MaximumValue);

        // Current mode 
        rblLineMarking.SelectedValue = currentMode;

        // LoadDrawLayers must come first, because FillDimensioningSettings reads the selected item
        // of the list it rebuilds.
        LoadDrawLayers();
        FillDimensioningSettings();
    }

    /// <summary>
    /// Load all drawing layers
    /// </summary>
    private void LoadDrawLayers()
    {
        // Null when currentMode is neither DimensionLine nor Marking; the list is then left empty.
        SortedList<string, DimensionLayer> drawLayers = GetCurrentDrawLayers();

        listDrawlayers.Items.Clear();

        if (null == drawLayers)
        {
            return;
        }

        // SortedList enumerates by key, so the drop-down shows the layer names in sorted order.
        // After Clear no item is explicitly selected, and a DropDownList then reports its first
        // item as selected.
        foreach (KeyValuePair<string, DimensionLayer> layerKV in drawLayers)
        {
            listDrawlayers.Items.Add(new ListItem(layerKV.Key, layerKV.Key));
        }
    }

    /// <summary>
    /// Fill current dimension draw layers
    /// </summary>
    private void FillDimensioningSettings()
    {
        // Shows the settings of the selected layer, or the mode's session settings when no listed
        // layer is selected. The selected layer's settings are copied into the session settings
        // object, so they become the starting values for the next new layer in this mode.
        DimensioningSettings currSetting = GetCurrentSetting();

        if (null == currSetting)
        {
            return;
        }

        if (listDrawlayers.SelectedItem != null)
        {
            string selectLayer = listDrawlayers.SelectedItem.Text;
            SortedList<string, DimensionLayer> drawLayers = GetCurrentDrawLayers();
            if (drawLayers.ContainsKey(selectLayer))
            {
                DimensionLayer ddLayer = GetCurrentDrawLayers()[selectLayer];
                if (ddLayer != null)
                {
                    // Assign overwrites the shared session settings in place rather than replacing
                    // the object stored in Session.
                    currSetting.Assign(ddLayer.Setting);
                }
            }
        }


        ckbSnap.Checked = currSetting.needSnap;
        tbSnapRatio.Enabled = ckbSnap.Checked;
        // Formatted with the current culture, which matches the culture-dependent Double.Parse in
        // RetrieveDimensioningSetting. For example, 5 shows as 5, and 2.5 shows as 2.5 or 2,5
        // depending on the culture.
        tbSnapRatio.Text = currSetting.snapRatio.ToString();
        tbTextSize.Text = currSetting.textSize.ToString();
        // Each value must match an existing item value in its list; otherwise the SelectedValue
        // setter throws.
        listTextColor.SelectedValue = currSetting.textColor;
        listPattern.SelectedValue = currSetting.lineStyle.pattern;
        listColor.SelectedValue = currSetting.lineStyle.color;
    }

    /// <summary>
    /// Returns the map's own SRS text, or DEFAULT_MAP_SRS when that text is null or empty.
    /// </summary>
    private static string GetMapSRS(MgMapBase map)
    {
        string mapSrs = map.MapSRS;
        if (!string.IsNullOrEmpty(mapSrs))
        {
            return mapSrs;
        }
        return DEFAULT_MAP_SRS;
    }

    /// <summary>
    /// Create a snap circle layer
    /// </summary>
    /// <param name="resourceService"></param>
    /// <param name="featureService"></param>
    /// <param name="map"></param>
    /// <param name="layerName"></param>
    /// <returns></returns>
    private MgLayer CreateSnapCircleLayer(MgResourceService resourceService,
                                            MgFeatureService featureService,
                                            MgMap map,
                                            string layerName)
    {
        // Builds the snap circle layer in three steps. First, an SDF feature source in the session
        // repository with an auto-numbered ID and a curve string geometry. Second, a layer
        // definition from the SnapCircle.xml template, pointed at that source. Third, an MgLayer
        // made from the definition. The layer is returned without being added to the map; the
        // caller inserts it and saves. Both resource ids are derived from the layer name, which
        // must be a valid MapGuide resource name.
        MgResourceIdentifier resID = new MgResourceIdentifier(
            "Session:" + MGSessionID + "//" + layerName + ".FeatureSource");

        // Obtain the MapGuide coordinate system
        MgCoordinateSystemFactory csFactory = new MgCoordinateSystemFactory();
        // Get map srs
        string mapSrs = GetMapSRS(map);
        // The coordinate system is built from the map SRS text, so stored geometries use the map's
        // coordinates.
        MgCoordinateSystem mgCs = csFactory.Create(mapSrs);

        // Create a new feature schema. Each feature schema can have many class definitions.
        MgClassDefinition classDef = new MgClassDefinition();
        // Set the name of the class definition. For schema to be valid,
        // it must have at least one class definition.
        classDef.SetName(layerName);

        MgPropertyDefinitionCollection props = classDef.GetProperties();

        // Add ID to the class definition. ID will be used to identify each feature.
        MgDataPropertyDefinition idProp = new MgDataPropertyDefinition("ID");
        idProp.SetDataType(MgPropertyType.Int32);
        idProp.SetReadOnly(true);
        idProp.SetNullable(false);
        // The provider generates IDs on insert, so no insert command on this page supplies ID, and
        // the delete filter ID>=0 used elsewhere covers the generated values.
        idProp.SetAutoGeneration(true);
        props.Add(idProp);
        // Add the geometric property to the class definition
        MgGeometricPropertyDefinition geomProp = new MgGeometricPropertyDefinition("Location");
        geomProp.SetGeometryTypes(MgGeometryType.CurveString);
        geomProp.SetHasElevation(false);
        geomProp.SetHasMeasure(false);
        geomProp.SetReadOnly(false);
        // The geometry is tied to a spatial context named by the coordinate system code. The same
        // code is passed as the context name when the SDF is created below, which links the two.
        geomProp.SetSpatialContextAssociation(mgCs.CsCode);
        props.Add(geomProp);

        // The ID property is an identity property.
        MgPropertyDefinitionCollection idProps = classDef.GetIdentityProperties();
        idProps.Add(idProp);
        // The Location is the elementary geometric property for the point.
        classDef.SetDefaultGeometryPropertyName("Location");

        // The schema is dynamically built at run-time and passed into the FDO mgCreateSdf  
        MgFeatureSchema schema = new MgFeatureSchema();
        schema.SetName(layerName + "Schema");
        schema.GetClasses().Add(classDef);

        // Create the SDF
        string csWkt = mgCs.CsCode;
        // Despite its name, csWkt holds the coordinate system code, used here as the spatial
        // context name; the WKT itself is the second argument.
        MgCreateSdfParams create = new MgCreateSdfParams(csWkt, mapSrs, schema);
        featureService.CreateFeatureSource(resID, create);

        // Create layer definition XML
        XmlDocument doc = new XmlDocument();

        doc.PreserveWhitespace = false;
        // The template is read from the application folder and must contain ResourceId and
        // FeatureName elements; the first of each is filled in.
        doc.Load(Request.ServerVariables["APPL_PHYSICAL_PATH"] + "SnapCircle.xml");
        XmlNode fsIdNode = doc.GetElementsByTagName("ResourceId").Item(0);
        // The feature source id is appended as a new text node, so any text already inside the
        // template's ResourceId element stays in front of it.
        XmlNode fsIdTextNode = doc.CreateTextNode(resID.ToString());
        fsIdNode.AppendChild(fsIdTextNode);
        XmlNode featureNameNode = doc.GetElementsByTagName("FeatureName").Item(0);
        featureNameNode.InnerText = layerName;

        //Put Layer Definition into memory stream
        MemoryStream stream = new MemoryStream();
        doc.Save(stream);

        // convert stream to string
        byte[] modLayerDef = stream.ToArray();
        Encoding encode = Encoding.UTF8;
        // XmlDocument.Save writes a byte order mark when saving as UTF-8, and it decodes to the
        // single character U+FEFF. The Substring(1) below drops it before the text is encoded
        // again, so the stored resource starts directly with the XML.
        string resourceContent = new string(encode.GetChars(modLayerDef));
        // remove unicode
        resourceContent = resourceContent.Substring(1);
        modLayerDef = encode.GetBytes(resourceContent);

        //Put streamed layer defintion in MgByteSource...
        MgByteSource byteSource = new MgByteSource(modLayerDef, modLayerDef.Length);
        byteSource.SetMimeType(MgMimeType.Xml);

        //...in order to add the resource.
        MgResourceIdentifier mapResId = new MgResourceIdentifier(
            "Session:" + MGSessionID + "//" + layerName + ".LayerDefinition");
        // Stores the definition under a session-repository id derived from the layer name,
        // replacing any definition already stored at that id.
        resourceService.SetResource(mapResId, byteSource.GetReader(), null);
        // Create a layer from the new layer definition

        MgLayer layer = new MgLayer(mapResId, resourceService);
        layer.SetName(layerName);
        layer.SetLegendLabel(Resources.Resource.DimensioningSnapCircle);
        layer.SetDisplayInLegend(false);
        layer.SetSelectable(false);
        layer.SetVisible(true);

        return layer;
    }

    /// <summary>
    /// Create a line string layer
    /// </summary>
    /// <param name="resourceService"></param>
    /// <param name="featureService"></param>
    /// <param name="map"></param>
    /// <param name="layerName"></param>
    /// <returns></returns>
    private MgLayer CreateLineStringLayer(MgResourceService resourceService,
                                        MgFeatureService featureService,
                                        MgMap map,
                                        string layerName,
                                        DimensioningSettings settings)
    {
        // Built the same way as in CreateSnapCircleLayer, for the layer that holds digitized
        // lines. Beside ID, the class adds a nullable Text string of up to 512 characters, and the
        // geometry is a line string. The DimensioningLineString.xml template is filled with the
        // style values from settings before it is stored.
        MgResourceIdentifier resID = new MgResourceIdentifier(
            "Session:" + MGSessionID + "//" + layerName + ".FeatureSource");

        // Obtain the MapGuide coordinate system
        MgCoordinateSystemFactory csFactory = new MgCoordinateSystemFactory();
        // Get map srs
        string mapSrs = GetMapSRS(map);
        MgCoordinateSystem mgCs = csFactory.Create(mapSrs);

        // Create a new feature schema. Each feature schema can have many class definitions.
        MgClassDefinition classDef = new MgClassDefinition();
        // Set the name of the class definition. For schema to be valid,
        // it must have at least one class definition.
        classDef.SetName(layerName);

        MgPropertyDefinitionCollection props = classDef.GetProperties();

        // Add ID to the class definition. ID will be used to identify each feature.
        MgDataPropertyDefinition idProp = new MgDataPropertyDefinition("ID");
        idProp.SetDataType(MgPropertyType.Int32);
        idProp.SetReadOnly(true);
        idProp.SetNullable(false);
        idProp.SetAutoGeneration(true);
        props.Add(idProp);

        // Add the text to the class definition
        MgDataPropertyDefinition textProp = new MgDataPropertyDefinition("Text");
        textProp.SetDataType(MgPropertyType.String);
        // Text holds the text stored with each line: InsertLineString writes an empty string and
        // InsertOrthoLine writes the measured length.
        textProp.SetLength(512);
        textProp.SetNullable(true);
        props.Add(textProp);

        // Add the geometric property to the class definition
        MgGeometricPropertyDefinition geomProp = new MgGeometricPropertyDefinition("Location");
        geomProp.SetGeometryTypes(MgGeometryType.LineString);
        geomProp.SetHasElevation(false);
        geomProp.SetHasMeasure(false);
        geomProp.SetReadOnly(false);
        geomProp.SetSpatialContextAssociation(mgCs.CsCode);
        props.Add(geomProp);

        // The ID property is an identity property.
        MgPropertyDefinitionCollection idProps = classDef.GetIdentityProperties();
        idProps.Add(idProp);
        // The Location is the elementary geometric property for the point.
        classDef.SetDefaultGeometryPropertyName("Location");

        // The schema is dynamically built at run-time and passed into the FDO mgCreateSdf
        // or mgCreateFeatureSource processor.
        MgFeatureSchema schema = new MgFeatureSchema();
        schema.SetName(layerName + "Schema");
        schema.GetClasses().Add(classDef);

        // Create the SDF
        MgCreateSdfParams create = new MgCreateSdfParams(mgCs.CsCode, mapSrs, schema);
        featureService.CreateFeatureSource(resID, create);

        // Create layer definition XML
        XmlDocument doc = new XmlDocument();

        doc.PreserveWhitespace = false;
        // The style writes below depend on the template's element order: each lookup takes the
        // first element with that tag name, and Unit is written at both its first and second
        // occurrence.
        doc.Load(Request.ServerVariables["APPL_PHYSICAL_PATH"] + "DimensioningLineString.xml");
        XmlNode fsIdNode = doc.GetElementsByTagName("ResourceId").Item(0);
        XmlNode fsIdTextNode = doc.CreateTextNode(resID.ToString());
        fsIdNode.AppendChild(fsIdTextNode);
        XmlNode lineStyleNode = doc.GetElementsByTagName("LineStyle").Item(0);
        lineStyleNode.InnerText = settings.lineStyle.pattern;
        XmlNode thicknessNode = doc.GetElementsByTagName("Thickness").Item(0);
        // ToString uses the current culture; with the default thickness of 0.0 the text is 0.
        thicknessNode.InnerText = settings.lineStyle.thickness.ToString();
        XmlNode colorNode = doc.GetElementsByTagName("Color").Item(0);
        colorNode.InnerText = settings.lineStyle.color;
        XmlNode fgColorNode = doc.GetElementsByTagName("ForegroundColor").Item(0);
        // ForegroundColor takes the text color, while Color takes the line color.
        fgColorNode.InnerText = settings.textColor;
        XmlNode fontSizeNode = doc.GetElementsByTagName("SizeY").Item(0);
        fontSizeNode.InnerText = settings.textSize.ToString();
        XmlNode unitNode = doc.GetElementsByTagName("Unit").Item(0);
        unitNode.InnerText = settings.lineStyle.unit;
        // The template must contain at least two Unit elements, and both get the same unit, Meters
        // by default.
        unitNode = doc.GetElementsByTagName("Unit").Item(1);
        unitNode.InnerText = settings.lineStyle.unit;
        XmlNode featureNameNode = doc.GetElementsByTagName("FeatureName").Item(0);
        featureNameNode.InnerText = layerName;

        //Put Layer Definition into memory stream
        MemoryStream stream = new MemoryStream();
        doc.Save(stream);

        // convert stream to string
        byte[] modLayerDef = stream.ToArray();
        Encoding encode = Encoding.UTF8;
        string resourceContent = new string(encode.GetChars(modLayerDef));
        // remove unicode
        resourceContent = resourceContent.Substring(1);
        modLayerDef = encode.GetBytes(resourceContent);

        //Put streamed layer defintion in MgByteSource...
        MgByteSource byteSource = new MgByteSource(modLayerDef, modLayerDef.Length);
        byteSource.SetMimeType(MgMimeType.Xml);

        //...in order to add the resource.
        MgResourceIdentifier mapResId = new MgResourceIdentifier(
            "Session:" + MGSessionID + "//" + layerName + ".LayerDefinition");
        resourceService.SetResource(mapResId, byteSource.GetReader(), null);
        // Create a layer from the new layer definition

        MgLayer layer = new MgLayer(mapResId, resourceService);
        layer.SetName(layerName);
        layer.SetLegendLabel(Resources.Resource.DimensioningLineString);
        layer.SetDisplayInLegend(false);
        layer.SetSelectable(false);

        return layer;
    }

    /// <summary>
    /// Create a text layer
    /// </summary>
    /// <param name="resourceService"></param>
    /// <param name="featureService"></param>
    /// <param name="map"></param>
    /// <param name="layerName"></param>
    /// <returns></returns>
    private MgLayer CreateTextLayer(MgResourceService resourceService,
                                        MgFeatureService featureService,
                                        MgMap map,
                                        string layerName)
    {
        // Builds the Marking mode text layer, styled by the DimensioningMarkingText.xml template.
        // Its point features carry a Text of up to 512 characters, a HorzAlignment string
        // defaulting to Left and a Rotation in degrees defaulting to 0.0. DrawMarkingLine and
        // InsertOrthoLine fill these properties for each length text.
        MgResourceIdentifier resID = new MgResourceIdentifier(
            "Session:" + MGSessionID + "//" + layerName + ".FeatureSource");

        // Obtain the MapGuide coordinate system
        MgCoordinateSystemFactory csFactory = new MgCoordinateSystemFactory();
        // Get map srs
        string mapSrs = GetMapSRS(map);
        MgCoordinateSystem mgCs = csFactory.Create(mapSrs);

        // Create a new feature schema. Each feature schema can have many class definitions.
        MgClassDefinition classDef = new MgClassDefinition();
        // Set the name of the class definition. For schema to be valid,
        // it must have at least one class definition.
        classDef.SetName(layerName);

        MgPropertyDefinitionCollection props = classDef.GetProperties();

        // Add ID to the class definition. ID will be used to identify each feature.
        MgDataPropertyDefinition idProp = new MgDataPropertyDefinition("ID");
        idProp.SetDataType(MgPropertyType.Int32);
        idProp.SetReadOnly(true);
        idProp.SetNullable(false);
        idProp.SetAutoGeneration(true);
        props.Add(idProp);

        // Add the text to the class definition
        MgDataPropertyDefinition textProp = new MgDataPropertyDefinition("Text");
        textProp.SetDataType(MgPropertyType.String);
        textProp.SetLength(512);
        props.Add(textProp);

        // Add the horzalignment to the class definition
        MgDataPropertyDefinition alignmentProp = new MgDataPropertyDefinition("HorzAlignment");
        alignmentProp.SetDataType(MgPropertyType.String);
        alignmentProp.SetLength(128);
        // The default applies when an insert omits the property; both writers on this page pass
        // HorzAlignment explicitly.
        alignmentProp.SetDefaultValue("Left");
        props.Add(alignmentProp);

        // Add the rotation to the class definition
        MgDataPropertyDefinition rotationProp = new MgDataPropertyDefinition("Rotation");
        rotationProp.SetDataType(MgPropertyType.Double);
        rotationProp.SetDefaultValue("0.0");
        props.Add(rotationProp);

        // Add the geometric property to the class definition    
        MgGeometricPropertyDefinition geomProp = new MgGeometricPropertyDefinition("Location");
        geomProp.SetGeometryTypes(MgFeatureGeometricType.Point);
        geomProp.SetHasElevation(false);
        geomProp.SetHasMeasure(false);
        geomProp.SetReadOnly(false);
        geomProp.SetSpatialContextAssociation(mgCs.CsCode);
        props.Add(geomProp);

        // The ID property is an identity property.
        MgPropertyDefinitionCollection idProps = classDef.GetIdentityProperties();
        idProps.Add(idProp);
        // The Location is the elementary geometric property for the point.
        classDef.SetDefaultGeometryPropertyName("Location");

        // The schema is dynamically built at run-time and passed into the FDO mgCreateSdf
        // or mgCreateFeatureSource processor.
        MgFeatureSchema schema = new MgFeatureSchema();
        schema.SetName(layerName + "Schema");
        schema.GetClasses().Add(classDef);

        // Create the SDF
        MgCreateSdfParams create = new MgCreateSdfParams(mgCs.CsCode, mapSrs, schema);
        featureService.CreateFeatureSource(resID, create);

        // Create layer definition XML
        XmlDocument doc = new XmlDocument();

        doc.PreserveWhitespace = false;
        // Apart from ResourceId and FeatureName the template is used unchanged; UpdateLayerStyle
        // writes the text size and colors later.
        doc.Load(Request.ServerVariables["APPL_PHYSICAL_PATH"] + "DimensioningMarkingText.xml");
        XmlNode lyrDefNode = doc.GetElementsByTagName("ResourceId").Item(0);
        XmlNode lyrDefTextNode = doc.CreateTextNode(resID.ToString());
        lyrDefNode.AppendChild(lyrDefTextNode);
        XmlNode featureNameNode = doc.GetElementsByTagName("FeatureName").Item(0);
        featureNameNode.InnerText = layerName;

        //Put Layer Definition into memory stream
        MemoryStream stream = new MemoryStream();
        doc.Save(stream);

        // convert stream to string
        byte[] modLayerDef = stream.ToArray();
        Encoding encode = Encoding.UTF8;
        string resourceContent = new string(encode.GetChars(modLayerDef));
        // remove unicode
        resourceContent = resourceContent.Substring(1);
        modLayerDef = encode.GetBytes(resourceContent);

        //Put streamed layer defintion in MgByteSource...
        MgByteSource byteSource = new MgByteSource(modLayerDef, modLayerDef.Length);
        byteSource.SetMimeType(MgMimeType.Xml);

        //...in order to add the resource.
        MgResourceIdentifier mapResId = new MgResourceIdentifier(
            "Session:" + MGSessionID + "//" + layerName + ".LayerDefinition");
        resourceService.SetResource(mapResId, byteSource.GetReader(), null);
        // Create a layer from the new layer definition

        MgLayer layer = new MgLayer(mapResId, resourceService);
        layer.SetName(layerName);
        layer.SetLegendLabel(Resources.Resource.DimensioningMarkingText);
        layer.SetDisplayInLegend(false);
        layer.SetSelectable(false);

        return layer;
    }

    private MgLayer CreateAreaLayer(MgResourceService resourceService,
                                        MgFeatureService featureService,
                                        MgMap map,
                                        string layerName)
    {
        // Builds the arrowhead layer for DimensionLine mode: polygon features with only an ID and
        // a geometry, styled by the DimensioningArea.xml template. DrawDimensionLineArrows inserts
        // two triangles per line into it, and UpdateLayerStyle later sets its colors to the line
        // color.
        MgResourceIdentifier resID = new MgResourceIdentifier(
            "Session:" + MGSessionID + "//" + layerName + ".FeatureSource");

        // Obtain the MapGuide coordinate system
        MgCoordinateSystemFactory csFactory = new MgCoordinateSystemFactory();
        // Get map srs
        string mapSrs = GetMapSRS(map);
        MgCoordinateSystem mgCs = csFactory.Create(mapSrs);

        // Create a new feature schema. Each feature schema can have many class definitions.
        MgClassDefinition classDef = new MgClassDefinition();
        // Set the name of the class definition. For schema to be valid,
        // it must have at least one class definition.
        classDef.SetName(layerName);

        MgPropertyDefinitionCollection props = classDef.GetProperties();

        // Add ID to the class definition. ID will be used to identify each feature.
        MgDataPropertyDefinition idProp = new MgDataPropertyDefinition("ID");
        idProp.SetDataType(MgPropertyType.Int32);
        idProp.SetReadOnly(true);
        idProp.SetNullable(false);
        idProp.SetAutoGeneration(true);
        props.Add(idProp);
        // Add the geometric property to the class definition
        MgGeometricPropertyDefinition geomProp = new MgGeometricPropertyDefinition("Location");
        geomProp.SetGeometryTypes(MgGeometryType.Polygon);
        geomProp.SetHasElevation(false);
        geomProp.SetHasMeasure(false);
        geomProp.SetReadOnly(false);
        geomProp.SetSpatialContextAssociation(mgCs.CsCode);
        props.Add(geomProp);

        // The ID property is an identity property.
        MgPropertyDefinitionCollection idProps = classDef.GetIdentityProperties();
        idProps.Add(idProp);
        // The Location is the elementary geometric property for the point.
        classDef.SetDefaultGeometryPropertyName("Location");

        // The schema is dynamically built at run-time and passed into the FDO mgCreateSdf
        // or mgCreateFeatureSource processor.
        MgFeatureSchema schema = new MgFeatureSchema();
        schema.SetName(layerName + "Schema");
        schema.GetClasses().Add(classDef);

        // Create the SDF
        MgCreateSdfParams create = new MgCreateSdfParams(mgCs.CsCode, mapSrs, schema);
        featureService.CreateFeatureSource(resID, create);

        // Create layer definition XML
        XmlDocument doc = new XmlDocument();

        doc.PreserveWhitespace = false;
        doc.Load(Request.ServerVariables["APPL_PHYSICAL_PATH"] + "DimensioningArea.xml");
        XmlNode fsIdNode = doc.GetElementsByTagName("ResourceId").Item(0);
        XmlNode fsIdTextNode = doc.CreateTextNode(resID.ToString());
        fsIdNode.AppendChild(fsIdTextNode);
        XmlNode featureNameNode = doc.GetElementsByTagName("FeatureName").Item(0);
        featureNameNode.InnerText = layerName;

        //Put Layer Definition into memory stream
        MemoryStream stream = new MemoryStream();
        doc.Save(stream);

        // convert stream to string
        byte[] modLayerDef = stream.ToArray();
        Encoding encode = Encoding.UTF8;
        string resourceContent = new string(encode.GetChars(modLayerDef));
        // remove unicode
        resourceContent = resourceContent.Substring(1);
        modLayerDef = encode.GetBytes(resourceContent);

        //Put streamed layer defintion in MgByteSource...
        MgByteSource byteSource = new MgByteSource(modLayerDef, modLayerDef.Length);
        byteSource.SetMimeType(MgMimeType.Xml);

        //...in order to add the resource.
        MgResourceIdentifier mapResId = new MgResourceIdentifier(
            "Session:" + MGSessionID + "//" + layerName + ".LayerDefinition");
        resourceService.SetResource(mapResId, byteSource.GetReader(), null);
        // Create a layer from the new layer definition

        MgLayer layer = new MgLayer(mapResId, resourceService);
        layer.SetName(layerName);
        layer.SetLegendLabel(Resources.Resource.DimensioningArea);
        layer.SetDisplayInLegend(false);
        layer.SetSelectable(false);

        return layer;
    }

    /// <summary>
    /// Reads the MapGuide session id from the web client's shared values; returns null when no web
    /// client is in session.
    /// </summary>
    private string GetSessionID()
    {    
        Renritor.Web.App.Client tbWebClient = (Renritor.Web.App.Client)Session["TBWeb"];
        if (tbWebClient == null)
        {
            return null;
        }
        return tbWebClient.GetSharedValue("MgSessionId");
    }

    /// <summary>
    /// Takes the layout resource id from the web client's shared values and resolves it to a map
    /// definition; returns null when no web client is in session.
    /// </summary>
    private MgResourceIdentifier GetMapResourceID(MgResourceService resourceService)
    {

        Renritor.Web.App.Client tbWebClient = (Renritor.Web.App.Client)Session["TBWeb"];
        if (tbWebClient == null)
        {
            return null;
        }
        string webLayout = tbWebClient.GetSharedValue("MgWebLayout").ToString();
        return GetMapResourceID(resourceService, webLayout);
    }

    /// <summary>
    /// Decides by what the layout id contains, ignoring case. An id containing weblayout is opened
    /// as an MgWebLayout, and its map definition is used. An id containing applicationdefinition is
    /// read as XML, and the first non-empty ResourceId element in document order is taken as the
    /// map. The weblayout test wins when both words appear, and any other id gives null.
    /// </summary>
    private MgResourceIdentifier GetMapResourceID(MgResourceService resourceService, string webLayout)
    {
        MgResourceIdentifier mapResourceID = null;

        if (Regex.IsMatch(webLayout, "weblayout", RegexOptions.IgnoreCase))
        {
            MgResourceIdentifier resId = new MgResourceIdentifier(webLayout);
            MgWebLayout webLayoutObject = new MgWebLayout(resourceService, resId);
            mapResourceID = new MgResourceIdentifier(webLayoutObject.GetMapDefinition());
        }
        else if (Regex.IsMatch(webLayout, "applicationdefinition", RegexOptions.IgnoreCase))
        {
            MgResourceIdentifier resId = new MgResourceIdentifier(webLayout);
            MgByteReader appDefRdr = resourceService.GetResourceContent(resId);

            // The reader's content as a string; empty content raises an exception before any
            // parsing.
            string appDefCol = appDefRdr.ToString();

            if (string.IsNullOrEmpty(appDefCol))
                throw new ArgumentNullException("Application Definition is null");

            XmlDocument doc = new XmlDocument();
            // With no resolver set, external DTDs or entities referenced by the content are not
            // fetched during loading.
            doc.XmlResolver = null;

            doc.Load(new StringReader(appDefCol));

            XmlNodeList mapResIdNodes = doc.GetElementsByTagName("ResourceId");
            // Relies on the map's ResourceId being the first non-empty one in the document.
            foreach (XmlNode mapResIdNode in mapResIdNodes)
            {
                if (!string.IsNullOrEmpty(mapResIdNode.InnerText))
                {
                    mapResourceID = new MgResourceIdentifier(mapResIdNode.InnerText);
                    break;
                }
            }
        }
        return mapResourceID;
    }

    /// <summary>
    /// Client coordinates use a period as the decimal separator, so they are parsed with the
    /// invariant culture: 12.5 reads as 12.5 whatever the server culture.
    /// </summary>
    private double StringToDouble(string value)
    {
        return double.Parse(value, System.Globalization.CultureInfo.InvariantCulture);
    }

    /// <summary>
    /// Switch line string and marking
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    protected void rblLineMarking_SelectedIndexChanged(Object sender, EventArgs e)
    {
        // Page_Load has already read the same selection into currentMode; what this handler adds
        // is reloading the layer list and settings for the newly chosen mode.
        currentMode = rblLineMarking.SelectedItem.Value;

        LoadDrawLayers();
        FillDimensioningSettings();
    }

    /// <summary>
    /// New a layer
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    protected void btnNew_Click(object sender, System.EventArgs e)
    {
        // The name comes from the hidden field filled by the InquireLayerName prompt. An empty
        // field means the prompt was cancelled or never shown, and nothing happens.
        string layerName = dimensionInfo.Value;
        if (null == layerName)
        {
            return;
        }
        if (0 == layerName.Length)
        {
            return;
        }
        // Surrounding spaces are removed before the character, length and duplicate checks, so a
        // name typed as ' A ' is stored as 'A'.
        layerName = layerName.Trim();

        // The name becomes part of resource ids, so characters that are invalid in file names are
        // refused; each refusal shows an alert and stops.
        char[] illegalChars = System.IO.Path.GetInvalidFileNameChars();
        if (layerName.IndexOfAny(illegalChars) > -1)
        {
            if (!this.ClientScript.IsClientScriptBlockRegistered("InvalidLayerName"))
            {
                string alertScript = "<script type =\"text/javascript\"> ";
                alertScript += string.Format(@"alert('{0}');", Resources.Resource.InvalidLayerName);
                alertScript += "</script>";
                this.ClientScript.RegisterStartupScript(this.GetType(), "InvalidLayerName", alertScript);
            }
            return;
        }
        // The limit applies to the trimmed name: 50 characters pass and 51 are refused.
        if (layerName.Length > maxLenOfLayerName)
        {
            if (!this.ClientScript.IsClientScriptBlockRegistered("LayerNameTooLong"))
            {
                string alertScript = "<script type =\"text/javascript\"> ";
                alertScript += string.Format(@"alert('{0}');", string.Format(Resources.Resource.LayerNameTooLong, maxLenOfLayerName));
                alertScript += "</script>";
                this.ClientScript.RegisterStartupScript(this.GetType(), "LayerNameTooLong", alertScript);
            }
            return;
        }
        // Duplicates are checked against the current mode's list only, ignoring case, so A and a
        // clash within one mode. The same name may still exist in both modes, because the mode is
        // part of the map layer name.
        System.Collections.IEnumerator i = listDrawlayers.Items.GetEnumerator();
        while (i.MoveNext())
        {
            ListItem li = i.Current as ListItem;
            if (null != li && 0 == String.Compare(li.Text, layerName, true))
            {
                if (!this.ClientScript.IsClientScriptBlockRegistered("LayerNameDuplicate"))
                {
                    string alertScript = "<script type =\"text/javascript\"> ";
                    alertScript += string.Format(@"alert('{0}');", HttpUtility.JavaScriptStringEncode(string.Format(Resources.Resource.LayerNameDuplicate, layerName)));
                    alertScript += "</script>";
                    this.ClientScript.RegisterStartupScript(this.GetType(), "LayerNameDuplicate", alertScript);
                }
                return;
            }
        }

        // Cleared so the name is not posted again with the next request.
        dimensionInfo.Value = "";

        // Copies the form fields into the mode's session settings, which GetCurrentSetting then
        // returns below as the style for the new layers.
        RetrieveDimensioningSetting();

        try
        {
            InitializeWebTier();

            // Validate the MapGuide Session   
            MgUserInformation userInfo = new MgUserInformation(MGSessionID);

            MgSiteConnection siteConnection = new MgSiteConnection();
            siteConnection.Open(userInfo);

            MgResourceService resourceService = siteConnection.CreateService(MgServiceType.ResourceService) as MgResourceService;
            MgFeatureService featureService = siteConnection.CreateService(MgServiceType.FeatureService) as MgFeatureService;

            MgMap map = new MgMap();
            map.Open(resourceService, MapName);
            
            DimensioningSettings settings = GetCurrentSetting();

            // Check the dimensioning line layer
            // If not exist, create it
            string drawLayerName = "Dimensioning_" + MGSessionID + "_" + currentMode + "_" + layerName;
            // Map layer names combine the prefix, session id, mode and user name: session S1, mode
            // Marking and name A give Dimensioning_S1_Marking_A. Helper layers add _ArrowLayer,
            // _LabelLayer or _MarkingTextLayer. A layer that already has the name, such as one
            // RemoveDrawLayer left in the map after a delete, is reused instead of created.
            MgLayer drawLineLayer = GetLayerByName(map, drawLayerName);
            if (null == drawLineLayer)
            {
                drawLineLayer = CreateLineStringLayer(resourceService, featureService, map, drawLayerName, settings);

                // Always put dimension line layer on top
                map.GetLayers().Insert(0, drawLineLayer);
            }

            // Check the dimensioning arrow temporary layer
            // If not exist, create it
            MgLayer assistantLayer = null;
            MgLayer labelLayer = null;
            // In DimensionLine mode each newly created layer goes to index 0 in turn, so when all
            // three are new the order from the top is label, arrows, line.
            if (0 == String.Compare(currentMode, "DimensionLine"))
            {
                assistantLayer = GetLayerByName(map, drawLayerName + "_ArrowLayer");
                if (null == assistantLayer)
                {
                    assistantLayer = CreateAreaLayer(resourceService, featureService, map, drawLayerName + "_ArrowLayer");

                    // Always put dimension line layer on top
                    map.GetLayers().Insert(0, assistantLayer);
                }

                // Check the dimensioning measure label temporary layer
                // If not exist, create it
                labelLayer = GetLayerByName(map, drawLayerName + "_LabelLayer");
                if (null == labelLayer)
                {
                    labelLayer = CreateLabelLayer(resourceService, featureService, map, drawLayerName + "_LabelLayer");
                    // Always put dimension line label on top
                    map.GetLayers().Insert(0, labelLayer);
                }
            }

            // Check the dimensioning marking text temporary layer
            // If not exist, create it
            else if (0 == String.Compare(currentMode, "Marking"))
            {
                // Marking mode needs only a text layer next to the line layer, and no label layer.
                assistantLayer = GetLayerByName(map, drawLayerName + "_MarkingTextLayer");
                if (null == assistantLayer)
                {
                    assistantLayer = CreateTextLayer(resourceService, featureService, map, drawLayerName + "_MarkingTextLayer");

                    // Always put marking line text layer on top
                    map.GetLayers().Insert(0, assistantLayer);
                }
            }

            // Only display when all layers are created or exist
            if (null != drawLineLayer && null != assistantLayer)
            {
                // DimensionLine mode also requires the label layer. map.Save runs only inside this
                // block, so the layers inserted above are stored in the map only when every
                // required layer is present.
                if (0 != String.Compare(currentMode, "DimensionLine") ||
                        null != labelLayer)
                {
                    // Only the helper layers are made visible here; the line layer is switched on
                    // when the first line is inserted.
                    assistantLayer.SetVisible(true);
                    if (null != labelLayer)
                    {
                        labelLayer.SetVisible(true);
                    }
                    map.Save(resourceService);

                    // Save dimensioning layer and displayed mode
                    DimensionLayer dimLayer = new DimensionLayer();
                    // The layer keeps its own copy of the settings, so later edits of the session
                    // settings do not restyle it until btnSave_Click copies them in.
                    dimLayer.Setting.Assign(settings);
                    dimLayer.LineLayerName = drawLineLayer.GetName();
                    dimLayer.AssistantLayerName = assistantLayer.GetName();
                    if (null != labelLayer)
                    {
                        dimLayer.LabelLayerName = labelLayer.GetName();
                    }
                    // Writes the settings into the layer definitions, saves the map again and asks
                    // the client to refresh; it uses currentMode to decide which helper layer
                    // styles to change.
                    UpdateLayerStyle(dimLayer);

                    SortedList<string, DimensionLayer> drawLayers = GetCurrentDrawLayers();
                    // Add throws when the key is already present. The case-insensitive check above
                    // stops such names earlier, as long as they are shown in the list.
                    drawLayers.Add(layerName, dimLayer);
                    listDrawlayers.Items.Add(new ListItem(layerName, layerName));
                    // The new layer becomes the selection, so digitizing and style changes apply
                    // to it next.
                    listDrawlayers.SelectedValue = layerName;
                }
            }
        }
        catch (MgInvalidResourceNameException)
        {
            // Names that MapGuide rejects as resource names end up here and get the same alert as
            // an invalid character.
            if (!this.ClientScript.IsClientScriptBlockRegistered("InvalidLayerName"))
            {
                string alertScript = "<script type =\"text/javascript\"> ";
                alertScript += string.Format(@"alert('{0}');", Resources.Resource.InvalidLayerName);
                alertScript += "</script>";
                this.ClientScript.RegisterStartupScript(this.GetType(), "InvalidLayerName", alertScript);
            }
        }
        catch (MgException ex)
        {
            WriteMessageToCommandline(ex.GetExceptionMessage() + "\t" + ex.GetDetails());
        }
        catch (Exception ex)
        {
            WriteMessageToCommandline(ex.Message);
        }
    }


    /// <summary>
    /// Save dimensioning setting
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    protected void btnSave_Click(object sender, System.EventArgs e)
    {
        // Saves the form settings into the selected layer of the current mode and restyles it;
        // nothing happens unless the selected layer exists in the session list.
        if (null == listDrawlayers.SelectedItem)
        {
            return;
        }

        string selectLayer = listDrawlayers.SelectedItem.Text;
        if (null == selectLayer)
        {
            return;
        }
        if (0 == selectLayer.Length)
        {
            return;
        }

        SortedList<string, DimensionLayer> drawLayers = GetCurrentDrawLayers();
        if (drawLayers.ContainsKey(selectLayer))
        {
            DimensionLayer drawLayer = drawLayers[selectLayer];

            // The form is copied into the session settings first and from there into the layer, so
            // both hold the same values afterwards.
            RetrieveDimensioningSetting();
            drawLayer.Setting.Assign(GetCurrentSetting());
            UpdateLayerStyle(drawLayer);
        }
    }

    /// <summary>
    /// Update the layer style
    /// </summary>
    /// <param name="layer"></param>
    private void UpdateLayerStyle(DimensionLayer layer)
    {
        // Rewrites up to three layer definitions in place. For each one it loads the XML, changes
        // the style elements, strips the byte order mark as the Create methods do, and stores the
        // XML back under the same id. Each lookup takes the first element with that tag name, so
        // the templates' element order decides which symbol changes. A missing layer or element
        // throws, and the catch blocks below only report the message.
        try
        {
            InitializeWebTier();

            // Validate the MapGuide Session   
            MgUserInformation userInfo = new MgUserInformation(MGSessionID);

            MgSiteConnection siteConnection = new MgSiteConnection();
            siteConnection.Open(userInfo);

            MgResourceService resourceService = siteConnection.CreateService(MgServiceType.ResourceService) as MgResourceService;
            MgFeatureService featureService = siteConnection.CreateService(MgServiceType.FeatureService) as MgFeatureService;

            MgMap map = new MgMap();
            map.Open(resourceService, MapName);
            MgLayer dimLineLayer = GetLayerByName(map, layer.LineLayerName);
            // The definition id is read from the map layer itself, so the edit applies to whatever
            // definition that layer uses.
            MgResourceIdentifier resId = dimLineLayer.GetLayerDefinition();
            MgByteReader resourceContent = resourceService.GetResourceContent(resId);
            string content = resourceContent.ToString();

            // Create layer definition XML
            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;

            doc.LoadXml(content);
            // On the line layer, the first SizeY and ForegroundColor take the text settings, and
            // the first LineStyle and Color take the line pattern and color.
            XmlNode fontSizeNode = doc.GetElementsByTagName("SizeY").Item(0);
            fontSizeNode.InnerText = layer.Setting.textSize.ToString();
            XmlNode fgColorNode = doc.GetElementsByTagName("ForegroundColor").Item(0);
            fgColorNode.InnerText = layer.Setting.textColor;
            XmlNode lineStyleNode = doc.GetElementsByTagName("LineStyle").Item(0);
            lineStyleNode.InnerText = layer.Setting.lineStyle.pattern;
            XmlNode colorNode = doc.GetElementsByTagName("Color").Item(0);
            colorNode.InnerText = layer.Setting.lineStyle.color;

            //Put Layer Definition into memory stream
            MemoryStream stream = new MemoryStream();
            doc.Save(stream);

            // convert stream to string
            byte[] modLayerDef = stream.ToArray();
            Encoding encode = Encoding.UTF8;
            content = new string(encode.GetChars(modLayerDef));
            // remove unicode
            content = content.Substring(1);
            modLayerDef = encode.GetBytes(content);

            //Put streamed layer defintion in MgByteSource...
            MgByteSource byteSource = new MgByteSource(modLayerDef, modLayerDef.Length);
            byteSource.SetMimeType(MgMimeType.Xml);

            //...in order to add the resource.
            resourceService.SetResource(resId, byteSource.GetReader(), null);
            // ForceRefresh makes the map use the changed definition the next time it is drawn.
            dimLineLayer.ForceRefresh();
            
            MgLayer assistantLayer = GetLayerByName(map, layer.AssistantLayerName);
            resourceContent = resourceService.GetResourceContent(assistantLayer.GetLayerDefinition());
            content = resourceContent.ToString();

            // Create layer definition XML
            doc = new XmlDocument();
            doc.XmlResolver = null;

            doc.LoadXml(content);
            // The branch follows currentMode rather than the layer; every caller passes a layer
            // from the current mode's list, so the two agree.
            if (0 == String.Compare(currentMode, "DimensionLine"))
            {
                fgColorNode = doc.GetElementsByTagName("ForegroundColor").Item(0);
                // Arrowheads take the line color for both ForegroundColor and Color, so they match
                // the line they end.
                fgColorNode.InnerText = layer.Setting.lineStyle.color;
                lineStyleNode = doc.GetElementsByTagName("LineStyle").Item(0);
                lineStyleNode.InnerText = layer.Setting.lineStyle.pattern;
                colorNode = doc.GetElementsByTagName("Color").Item(0);
                colorNode.InnerText = layer.Setting.lineStyle.color;
            }
            else if (0 == String.Compare(currentMode, "Marking"))
            {
                // For Marking text, size and foreground come from the text settings, and the first
                // Color element also takes the text color.
                fontSizeNode = doc.GetElementsByTagName("SizeY").Item(0);
                fontSizeNode.InnerText = layer.Setting.textSize.ToString();
                fgColorNode = doc.GetElementsByTagName("ForegroundColor").Item(0);
                fgColorNode.InnerText = layer.Setting.textColor;
                XmlNode fillColorNode = doc.GetElementsByTagName("Color").Item(0);
                fillColorNode.InnerText = layer.Setting.textColor;
            }

            //Put Layer Definition into memory stream
            stream = new MemoryStream();
            doc.Save(stream);

            // convert stream to string
            modLayerDef = stream.ToArray();
            content = new string(encode.GetChars(modLayerDef));
            // remove unicode
            content = content.Substring(1);
            modLayerDef = encode.GetBytes(content);

            //Put streamed layer defintion in MgByteSource...
            byteSource = new MgByteSource(modLayerDef, modLayerDef.Length);
            byteSource.SetMimeType(MgMimeType.Xml);

            //...in order to add the resource.
            resourceService.SetResource(assistantLayer.GetLayerDefinition(), byteSource.GetReader(), null);
            assistantLayer.ForceRefresh();

            // Set only when the label size really changes, because labels are then moved to keep
            // the same spacing from their lines.
            bool fontSizeChanged = false;
            if (0 == String.Compare(currentMode, "DimensionLine"))
            {
                MgLayer labelLayer = GetLayerByName(map, layer.LabelLayerName);
                resourceContent = resourceService.GetResourceContent(labelLayer.GetLayerDefinition());
                content = resourceContent.ToString();

                // Create layer definition XML
                doc = new XmlDocument();
                doc.XmlResolver = null;

                doc.LoadXml(content);
                fgColorNode = doc.GetElementsByTagName("ForegroundColor").Item(0);
                fgColorNode.InnerText = layer.Setting.textColor;
                fontSizeNode = doc.GetElementsByTagName("SizeY").Item(0);
                // Compared as text. A SizeY of 1 against a new size of 1 leaves the labels where
                // they are, while a new size of 3 rewrites SizeY and triggers UpdateLabelPosition.
                if (0 != String.Compare(fontSizeNode.InnerText, layer.Setting.textSize.ToString()))
                {
                    fontSizeNode.InnerText = layer.Setting.textSize.ToString();
                    fontSizeChanged = true;
                }

                //Put Layer Definition into memory stream
                stream = new MemoryStream();
                doc.Save(stream);

                // convert stream to string
                modLayerDef = stream.ToArray();
                content = new string(encode.GetChars(modLayerDef));
                // remove unicode
                content = content.Substring(1);
                modLayerDef = encode.GetBytes(content);

                //Put streamed layer defintion in MgByteSource...
                byteSource = new MgByteSource(modLayerDef, modLayerDef.Length);
                byteSource.SetMimeType(MgMimeType.Xml);

                //...in order to add the resource.
                resourceService.SetResource(labelLayer.GetLayerDefinition(), byteSource.GetReader(), null);
                labelLayer.ForceRefresh();
            }

            // The map is saved before the labels are moved and again afterwards.
            map.Save(resourceService);
            if (fontSizeChanged)
            {
                MgLayer labelLayer = GetLayerByName(map, layer.LabelLayerName);
                // Moves every label in the layer half the new text size away from its line, using
                // the slope and midpoint stored with each label.
                UpdateLabelPosition(featureService, labelLayer, layer.Setting.textSize);
                map.Save(resourceService);
            }


            // The fixed key means RefreshMap is called only once per response, even when several
            // helpers ask for it.
            if (!this.ClientScript.IsStartupScriptRegistered("RefreshMap"))
            {
                StringBuilder startupScript = new StringBuilder();
                startupScript.AppendLine("<script type='text/javascript'>");
                startupScript.AppendLine("\t RefreshMap();");
                startupScript.AppendLine("</script>");
                this.ClientScript.RegisterStartupScript(this.GetType(), "RefreshMap", startupScript.ToString());
            }
        }
        catch (MgException ex)
        {
            WriteMessageToCommandline(ex.GetExceptionMessage() + "\t" + ex.GetDetails());
        }
        catch (Exception ex)
        {
            WriteMessageToCommandline(ex.Message);
        }
    }

    /// <summary>
    /// Delete current selected dimensioning layers
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    protected void btnDelete_Click(object sender, System.EventArgs e)
    {
        // Removes the layer from the session list and the drop-down first, then clears it on the
        // map. The map layers and their session resources stay, hidden and emptied.
        string layerName = listDrawlayers.SelectedValue;
        if (null == layerName)
        {
            return;
        }
        if (0 == layerName.Length)
        {
            return;
        }

        SortedList<string, DimensionLayer> drawLayers = GetCurrentDrawLayers();
        if (drawLayers.ContainsKey(layerName))
        {
            DimensionLayer drawLayer = drawLayers[layerName];
            drawLayers.Remove(layerName);
            listDrawlayers.Items.Remove(layerName);

            RemoveDrawLayer(drawLayer);

            // Shows the settings of whichever layer the list now reports as selected, which is its
            // first item.
            FillDimensioningSettings();
        }
    }

    /// <summary>
    /// Remove layer
    /// </summary>
    /// <param name="layer"></param>
    private void RemoveDrawLayer(DimensionLayer layer)
    {
        // Hides the line layer, the helper layer and, in DimensionLine mode, the label layer,
        // deletes all their features and saves the map. The layers stay in the map, so creating a
        // layer with the same name later picks them up again.
        try
        {
            InitializeWebTier();

            // Validate the MapGuide Session   
            MgUserInformation userInfo = new MgUserInformation(MGSessionID);

            MgSiteConnection siteConnection = new MgSiteConnection();
            siteConnection.Open(userInfo);

            MgResourceService resourceService = siteConnection.CreateService(MgServiceType.ResourceService) as MgResourceService;
            MgFeatureService featureService = siteConnection.CreateService(MgServiceType.FeatureService) as MgFeatureService;

            MgMap map = new MgMap();
            map.Open(resourceService, MapName);
            MgLayerCollection layers = map.GetLayers();

            // Here the layers are looked up by name through the collection itself rather than
            // through GetLayerByName.
            MgLayer lineLayer = layers.GetItem(layer.LineLayerName) as MgLayer;
            if (null != lineLayer)
            {
                lineLayer.SetVisible(false);
                RemoveAllFeaturesOnDimensioningLayer(map, lineLayer, resourceService, featureService);
            }

            MgLayer assistantLayer = layers.GetItem(layer.AssistantLayerName) as MgLayer;
            if (null != assistantLayer)
            {
                assistantLayer.SetVisible(false);
                RemoveAllFeaturesOnDimensioningLayer(map, assistantLayer, resourceService, featureService);
            }

            if (0 == currentMode.CompareTo("DimensionLine"))
            {
                MgLayer labelLayer = layers.GetItem(layer.LabelLayerName) as MgLayer;
                if (null != labelLayer)
                {
                    labelLayer.SetVisible(false);
                    RemoveAllFeaturesOnDimensioningLayer(map, labelLayer, resourceService, featureService);
                }
            }

            map.Save(resourceService);
            if (!this.ClientScript.IsStartupScriptRegistered("RefreshMap"))
            {
                StringBuilder startupScript = new StringBuilder();
                startupScript.AppendLine("<script type='text/javascript'>");
                startupScript.AppendLine("\t RefreshMap();");
                startupScript.AppendLine("</script>");
                this.ClientScript.RegisterStartupScript(this.GetType(), "RefreshMap", startupScript.ToString());
            }
        }
        catch (MgException ex)
        {
            WriteMessageToCommandline(ex.GetExceptionMessage() + "\t" + ex.GetDetails());
        }
        catch (Exception ex)
        {
            WriteMessageToCommandline(ex.Message);
        }
    }

    /// <summary>
    /// Digitize dimension line
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    protected void btnDigitize_Click(object sender, System.EventArgs e)
    {
        // Without a selected layer there is nothing to digitize into.
        if (null == listDrawlayers.SelectedItem)
        {
            return;
        }

        // DimensionLine mode locks the form while one line is digitized, and ParseDigitizeInfo
        // unlocks it when the line or a cancel message arrives. The registered script clears the
        // status line and polls cancelDigitizing every 500 ms. This branch then falls through past
        // the Marking checks to the DigitizeLine script at the end.
        if (0 == currentMode.CompareTo("DimensionLine"))
        {
            btnDigitize.Text = Resources.Resource.DimensioningDigitize;
            btnDigitize.ToolTip = Resources.Resource.DimensioningDigitizeALine;
            rblLineMarking.Enabled = false;
            ckbSnap.Enabled = false;
            tbSnapRatio.Enabled = false;
            tbTextSize.Enabled = false;
            listTextColor.Enabled = false;
            listPattern.Enabled = false;
            listColor.Enabled = false;
            btnSave.Enabled = false;
            listDrawlayers.Enabled = false;
            btnNew.Enabled = false;
            btnDelete.Enabled = false;
            btnClearObjects.Enabled = false;
            if (!this.ClientScript.IsStartupScriptRegistered("CancelDigitizeLine"))
            {
                StringBuilder startupScript = new StringBuilder();

                startupScript.AppendLine("<script type='text/javascript'>");
                startupScript.AppendLine("if( typeof(self.top.frames[1].SetWebStatusMsg)!='undefined' && self.top.frames[1].SetWebStatusMsg != null)");
                startupScript.AppendLine("\tself.top.frames[1].SetWebStatusMsg('');");
                startupScript.AppendLine("\t else self.top.frames[1].frames[1].SetWebStatusMsg('');");
                startupScript.AppendLine("\t cancelHandler = window.setInterval('cancelDigitizing()', 500);");
                startupScript.AppendLine("</script>");
                this.ClientScript.RegisterStartupScript(this.GetType(), "CancelDigitizeLine", startupScript.ToString());
            }
        }
        // Marking mode switches on the button text. The first press turns the button into a stop
        // button, locks the form and goes on to start digitizing. A press on the stop button
        // restores the form, clears the status line, calls a client map action and returns without
        // starting a new digitize.
        if ((0 == btnDigitize.Text.CompareTo(Resources.Resource.DimensioningDigitize)) && 
            (0 == currentMode.CompareTo("Marking")))
        {
            btnDigitize.Text = Resources.Resource.DimensioningDigitizeStop;
            btnDigitize.ToolTip = Resources.Resource.DimensioningStopDigitizing;
            rblLineMarking.Enabled = false;
            ckbSnap.Enabled = false;
            tbSnapRatio.Enabled = false;
            tbTextSize.Enabled = false;
            listTextColor.Enabled = false;
            listPattern.Enabled = false;
            listColor.Enabled = false;
            btnSave.Enabled = false;
            listDrawlayers.Enabled = false;
            btnNew.Enabled = false;
            btnDelete.Enabled = false;
            btnClearObjects.Enabled = false;
        }
        else if ((0 == btnDigitize.Text.CompareTo(Resources.Resource.DimensioningDigitizeStop)) &&
            (0 == currentMode.CompareTo("Marking")))
        {
            btnDigitize.Text = Resources.Resource.DimensioningDigitize;
            btnDigitize.ToolTip = Resources.Resource.DimensioningDigitizeALine;
            rblLineMarking.Enabled = true;
            ckbSnap.Enabled = true;
            tbSnapRatio.Enabled = ckbSnap.Checked;
            tbTextSize.Enabled = true;
            listTextColor.Enabled = true;
            listPattern.Enabled = true;
            listColor.Enabled = true;
            btnSave.Enabled = true;
            listDrawlayers.Enabled = true;
            btnNew.Enabled = true;
            btnDelete.Enabled = true;
            btnClearObjects.Enabled = true;
            if (!this.ClientScript.IsStartupScriptRegistered("CancelDigitizePoint"))
            {
                StringBuilder startupScript = new StringBuilder();
                startupScript.AppendLine("<script type='text/javascript'>");
                startupScript.AppendLine("if( typeof(self.top.frames[1].SetWebStatusMsg)!='undefined' && self.top.frames[1].SetWebStatusMsg != null)");
                startupScript.AppendLine("\tself.top.frames[1].SetWebStatusMsg('');");
                startupScript.AppendLine("\t else self.top.frames[1].frames[1].SetWebStatusMsg('');");
                startupScript.AppendLine("\t executeMapAction(15);");
                startupScript.AppendLine("</script>");
                this.ClientScript.RegisterStartupScript(this.GetType(), "CancelDigitizePoint", startupScript.ToString());
            }
            return;
        }

        // Starts line digitizing on the client with a status prompt for the current mode; the
        // result comes back as a LineString message in dimensionInfo.
        if (!this.ClientScript.IsStartupScriptRegistered("DigitizeLine"))
        {
            StringBuilder startupScript = new StringBuilder();
            startupScript.AppendLine("<script type='text/javascript'>");

            if (0 == currentMode.CompareTo("Marking"))
            {
                startupScript.AppendLine("if( typeof(self.top.frames[1].SetWebStatusMsg)!='undefined' && self.top.frames[1].SetWebStatusMsg != null)");
                startupScript.AppendLine("\tself.top.frames[1].SetWebStatusMsg('" + Resources.Resource.DigitizeMarkingLine + "');");
                startupScript.AppendLine("\t else self.top.frames[1].frames[1].SetWebStatusMsg('" + Resources.Resource.DigitizeMarkingLine + "');");
            }
            else
            {
                startupScript.AppendLine("if( typeof(self.top.frames[1].SetWebStatusMsg)!='undefined' && self.top.frames[1].SetWebStatusMsg != null)");
                startupScript.AppendLine("\tself.top.frames[1].SetWebStatusMsg('" + Resources.Resource.DigitizeDimensionLine + "');");
                startupScript.AppendLine("\t else self.top.frames[1].frames[1].SetWebStatusMsg('" + Resources.Resource.DigitizeDimensionLine + "');");
            }
            startupScript.AppendLine("\t DigitizeLine();");
            startupScript.AppendLine("</script>");
            this.ClientScript.RegisterStartupScript(this.GetType(), "DigitizeLine", startupScript.ToString());
        }
    }

    /// <summary>
    /// Analyze response
    /// </summary>
    /// <param name="digiInfo"></param>
    private void ParseDigitizeInfo(string digiInfo)
    {
        // Splitting on a capturing group keeps each comma as its own element, so values sit at
        // even indexes. LineString,2,0,0,3,4 becomes LineString , 2 , 0 , 0 , 3 , 4, with the kind
        // at 0, the count at 2 and the coordinates from 4 on.
        Regex r = new Regex(@"(,)"); // Regex to split the string

        string[] splitResult = r.Split(digiInfo);
        // The kind is compared without regard to case. Each handled kind clears dimensionInfo
        // afterwards. An unknown kind, or a Point while the posted mode is not Marked, stays in
        // the field untouched.
        if (0 == String.Compare("LineString", splitResult[0], true))
        {
            // recover draw line functionality
            if (0 == String.Compare(currentMode, "DimensionLine"))
            {
                // Only DimensionLine mode unlocks here; in Marking mode the form stays locked
                // until the stop button is pressed.
                rblLineMarking.Enabled = true;
                ckbSnap.Enabled = true;
                tbSnapRatio.Enabled = ckbSnap.Checked;
                tbTextSize.Enabled = true;
                listTextColor.Enabled = true;
                listPattern.Enabled = true;
                listColor.Enabled = true;
                btnSave.Enabled = true;
                listDrawlayers.Enabled = true;
                btnNew.Enabled = true;
                btnDelete.Enabled = true;
                btnClearObjects.Enabled = true;
                // An empty message clears the status prompt set when digitizing began.
                WriteMessageToCommandline("");
            }

            ProcessDimensioningLineString(splitResult);

            dimensionInfo.Value = "";
        }
        else if (0 == String.Compare("Marking", splitResult[0], true))
        {
            // A Marking message starts point picking for the offsets from the marked line.
            DigitizeMarkingPoint();

            dimensionInfo.Value = "";
        }
        // Response all 4 lines of the marking
        else if ((0 == String.Compare("Point", splitResult[0], true)) &&
            (0 == String.Compare(markingMode, "Marked", true)))
        {
            // Example: Point,12.5,7 gives X 12.5 at index 2 and Y 7 at index 4.
            ProcessMarkingPoint(splitResult);

            dimensionInfo.Value = "";
        }
        else if (0 == String.Compare("RemoveSnapPoints", splitResult[0], true))
        {
            // Hides the snap circles when the client asks for it.
            RemoveSnapPoints();

            dimensionInfo.Value = "";
        }
        else if (0 == String.Compare("CancelDigitizingLine", splitResult[0], true))
        {
            // recover draw line functionality
            if (0 == String.Compare(currentMode, "DimensionLine"))
            {
                rblLineMarking.Enabled = true;
                ckbSnap.Enabled = true;
                tbSnapRatio.Enabled = ckbSnap.Checked;
                tbTextSize.Enabled = true;
                listTextColor.Enabled = true;
                listPattern.Enabled = true;
                listColor.Enabled = true;
                btnSave.Enabled = true;
                listDrawlayers.Enabled = true;
                btnNew.Enabled = true;
                btnDelete.Enabled = true;
                btnClearObjects.Enabled = true;
            }

            dimensionInfo.Value = "";
        }
    }

    /// <summary>
    /// Process ortho line
    /// </summary>
    /// <param name="splitResult"></param>
    private void ProcessMarkingPoint(string[] splitResult)
    {
        // Calculate position
        double currPointX = StringToDouble(splitResult[2]);
        // Coordinates are read from indexes 2 and 4, because the separating commas take up the odd
        // indexes.
        double currPointY = StringToDouble(splitResult[4]);

        InsertOrthoLine(currPointX, currPointY);
    }

    /// <summary>
    /// Process dimesioning line string
    /// </summary>
    /// <param name="splitResult"></param>
    private void ProcessDimensioningLineString(string[] splitResult)
    {
        // Lines with fewer than two points are ignored. The loop reads exactly numOfPoints X,Y
        // pairs, stepping by 2 over the separators. For LineString,2,0,0,3,4 it reads (0,0) from
        // indexes 4 and 6 and (3,4) from indexes 8 and 10.
        int numOfPoints = int.Parse(splitResult[2], System.Globalization.CultureInfo.InvariantCulture);
        if (numOfPoints < 2)
        {
            return;
        }

        MgCoordinateCollection coords = new MgCoordinateCollection();

        MgGeometryFactory geomFactory = new MgGeometryFactory();
        int resultIndex = 4;
        for (; numOfPoints > 0; numOfPoints--)
        {
            double coordX = StringToDouble(splitResult[resultIndex]);
            resultIndex += 2;
            double coordY = StringToDouble(splitResult[resultIndex]);
            resultIndex += 2;

            MgCoordinate coord = geomFactory.CreateCoordinateXY(coordX, coordY);
            coords.Add(coord);
        }

        MgLineString lineString = geomFactory.CreateLineString(coords);

        InsertLineString(lineString);
    }

    /// <summary>
    /// Insert line string
    /// </summary>
    /// <param name="lineString"></param>
    private void InsertLineString(MgLineString lineString)
    {
        // Works on the layer selected in the drop-down; the name must be in the current mode's
        // session list.
        string curSelectLayerName = listDrawlayers.SelectedItem.Text;
        if (null == curSelectLayerName)
        {
            return;
        }

        SortedList<string, DimensionLayer> drawLayers = GetCurrentDrawLayers();

        if (!drawLayers.ContainsKey(curSelectLayerName))
        {
            return;
        }

        DimensionLayer currDrawLayer = drawLayers[curSelectLayerName];

        try
        {
            InitializeWebTier();

            // Validate the MapGuide Session   
            MgUserInformation userInfo = new MgUserInformation(MGSessionID);

            MgSiteConnection siteConnection = new MgSiteConnection();
            siteConnection.Open(userInfo);

            MgResourceService resourceService = siteConnection.CreateService(MgServiceType.ResourceService) as MgResourceService;
            MgFeatureService featureService = siteConnection.CreateService(MgServiceType.FeatureService) as MgFeatureService;

            MgMap map = new MgMap();
            map.Open(resourceService, MapName);
            MgLayer lineLayer = GetLayerByName(map, currDrawLayer.LineLayerName);
            MgLayer assistantLayer = GetLayerByName(map, currDrawLayer.AssistantLayerName);
            if (null != lineLayer && null != assistantLayer)
            {
                // Moving the line layer and then the helper layer to the top leaves the helper
                // above the line. In DimensionLine mode the label layer is moved above both
                // further down.
                MoveLayerToFirst(map.GetLayers(), lineLayer);
                MoveLayerToFirst(map.GetLayers(), assistantLayer);

                MgLineString snapBaseLineString = null;
                // With snapping on, each vertex is replaced by the nearest vertex of a visible
                // library layer within the snap radius, or kept as digitized when none is close
                // enough. The snapped line is what gets stored.
                if (currDrawLayer.Setting.needSnap == true)
                {
                    MgCoordinateIterator iter = lineString.GetCoordinates();
                    MgCoordinateCollection coords = new MgCoordinateCollection();
                    while (iter.MoveNext())
                    {
                        coords.Add(iter.GetCurrent());
                    }
                    // Returns one coordinate per input vertex, in order, so the snapped line has
                    // as many points as the digitized one.
                    MgCoordinateCollection snapCircleCoords = FindSnapPoints(resourceService, featureService, map, coords, currDrawLayer);
                    MgGeometryFactory geomFactory = new MgGeometryFactory();
                    MgLineString snapLine = geomFactory.CreateLineString(snapCircleCoords);
                    if (snapLine == null)
                        snapBaseLineString = lineString;
                    else
                        snapBaseLineString = snapLine;
                }
                else
                {
                    snapBaseLineString = lineString;
                }

                MgCoordinateSystemFactory csFactory = new MgCoordinateSystemFactory();
                string mapSrs = GetMapSRS(map);
                MgCoordinateSystem mgCs = csFactory.Create(mapSrs);
                MgCoordinateSystemMeasure measure = mgCs.GetMeasure();

                MgFeatureCommandCollection commands = new MgFeatureCommandCollection();
                MgPropertyCollection props = new MgPropertyCollection();

                // Arrows, labels and marking use only the end points. In a meter-based map, a
                // polyline through (0,0), (5,5) and (10,0) is labeled 10.00, the straight
                // distance, not the path length.
                MgCoordinate startCoord = snapBaseLineString.GetStartCoordinate();
                MgCoordinate endCoord = snapBaseLineString.GetEndCoordinate();

                // The line itself carries an empty Text.
                props.Add(new MgStringProperty("Text", ""));
                MgAgfReaderWriter reader = new MgAgfReaderWriter();
                props.Add(new MgGeometryProperty("Location", reader.Write(snapBaseLineString)));
                string className = lineLayer.GetFeatureClassName();
                // The commands are applied in sequence
                commands.Add(new MgInsertFeatures(className, props));

                if (commands.GetCount() > 0)
                {
                    // The feature source id is rebuilt from the layer name; it is the same id the
                    // Create methods gave that layer's source.
                    MgResourceIdentifier resId = new MgResourceIdentifier("Session:" + MGSessionID + "//" + lineLayer.GetName() + ".FeatureSource");
                    // Passing false runs the commands without a transaction; ReleaseReader closes
                    // the readers returned for the inserts.
                    ReleaseReader(featureService.UpdateFeatures(resId, commands, false), commands);
                    lineLayer.SetVisible(true);
                    lineLayer.ForceRefresh();

                    if (0 == String.Compare(currentMode, "DimensionLine"))
                    {
                        // DimensionLine mode adds arrowheads at both ends, then a length label,
                        // with the label layer moved to the very top.
                        DrawDimensionLineArrows(map, assistantLayer, startCoord, endCoord, resourceService, featureService);

                        MgLayer labelLayer = GetLayerByName(map, currDrawLayer.LabelLayerName);
                        MoveLayerToFirst(map.GetLayers(), labelLayer);
                        DrawDimensionLabel(map, resourceService, featureService, labelLayer, startCoord, endCoord, currDrawLayer.Setting.textSize);
                    }
                    else if (0 == String.Compare(currentMode, "Marking"))
                    {
                        // Marking mode keeps the snapped line in Session as the baseline that
                        // InsertOrthoLine measures against; each new marking line replaces the
                        // previous one.
                        Session["Dimensioning_" + MGSessionID + "_MarkingBaseline"] = snapBaseLineString;
                        DrawMarkingLine(map, assistantLayer, startCoord, endCoord, resourceService, featureService);
                    }
                    map.Save(resourceService);

                    // Snap circles are drawn around the line's final vertices after the map is
                    // saved.
                    if (currDrawLayer.Setting.needSnap == true)
                    {
                        MgCoordinateCollection coords = new MgCoordinateCollection();
                        MgCoordinateIterator iter = snapBaseLineString.GetCoordinates();
                        while (iter.MoveNext())
                        {
                            coords.Add(iter.GetCurrent());
                        }

                        // In DimensionLine mode a client timer removes the circles one second
                        // later. In Marking mode they stay until RemoveSnapPoints hides the layer.
                        bool onClient = false;
                        if (currentMode == "Marking")
                        {
                            onClient = true;
                        }

                        DrawSnapCircle(resourceService, featureService, map, coords, currDrawLayer.Setting.snapRatio, onClient);
                    }

                    if (!this.ClientScript.IsStartupScriptRegistered("RefreshMap"))
                    {
                        StringBuilder startupScript = new StringBuilder();
                        startupScript.AppendLine("<script type='text/javascript'>");
                        startupScript.AppendLine("\t RefreshMap();");
                        startupScript.AppendLine("</script>");
                        this.ClientScript.RegisterStartupScript(this.GetType(), "RefreshMap", startupScript.ToString());
                    }
                }
            }
        }
        catch (MgException ex)
        {
            WriteMessageToCommandline(ex.GetExceptionMessage() + "\t" + ex.GetDetails());
        }
        catch (Exception ex)
        {
            WriteMessageToCommandline(ex.Message);
        }
    }

    /// <summary>
    /// Draw dimension line arrows
    /// </summary>
    /// <param name="map"></param>
    /// <param name="dimensionLineLayer"></param>
    /// <param name="startCoord"></param>
    /// <param name="endCoord"></param>
    /// <param name="resourceService"></param>
    /// <param name="featureService"></param>
    private void DrawDimensionLineArrows(MgMap map, MgLayer dimensionLineLayer, 
                        MgCoordinate startCoord, MgCoordinate endCoord,
                        MgResourceService resourceService, MgFeatureService featureService)
    {
        // Draws one closed triangle at each end of the line and sends both in a single
        // UpdateFeatures call. For each arrow, SetPointIndex picks the tip end, then
        // GetTriangleCoord computes the two base corners 1 meter from the tip, converted to map
        // units. The ring runs P1, P2, the tip and back to P1.
        MgCoordinateSystemFactory csFactory = new MgCoordinateSystemFactory();
        string mapSrs = GetMapSRS(map);
        MgCoordinateSystem mgCs = csFactory.Create(mapSrs);
        MgAgfReaderWriter reader = new MgAgfReaderWriter();

        MgFeatureCommandCollection commands = new MgFeatureCommandCollection();
        // Arrow 0 goes at the end with the larger X, or at the end point when both X values are
        // equal; arrow 1 goes at the other end.
        SetPointIndex(0, startCoord, endCoord);
        GetTriangleCoord(0, startCoord, endCoord, mgCs.ConvertMetersToCoordinateSystemUnits(TriangleLength));
        MgGeometryFactory geometryFactory = new MgGeometryFactory();
        MgCoordinateCollection coords = new MgCoordinateCollection();
        coords.Add(geometryFactory.CreateCoordinateXY(triangleP1X, triangleP1Y));
        coords.Add(geometryFactory.CreateCoordinateXY(triangleP2X, triangleP2Y));
        // The tip is the chosen row of arrowPoints, which GetTriangleCoord has just filled from
        // the same start and end.
        coords.Add(geometryFactory.CreateCoordinateXY(arrowPoints[pointIndex, 0], arrowPoints[pointIndex, 1]));
        coords.Add(geometryFactory.CreateCoordinateXY(triangleP1X, triangleP1Y));
        MgLinearRing lr = geometryFactory.CreateLinearRing(coords);
        MgPolygon polygon = geometryFactory.CreatePolygon(lr, null);
        MgPropertyCollection props = new MgPropertyCollection();
        props.Add(new MgGeometryProperty("Location", reader.Write(polygon)));
        commands.Add(new MgInsertFeatures(dimensionLineLayer.GetFeatureClassName(), props));

        SetPointIndex(1, startCoord, endCoord);
        GetTriangleCoord(1, startCoord, endCoord, mgCs.ConvertMetersToCoordinateSystemUnits(TriangleLength));
        coords.Clear();
        coords.Add(geometryFactory.CreateCoordinateXY(triangleP1X, triangleP1Y));
        coords.Add(geometryFactory.CreateCoordinateXY(triangleP2X, triangleP2Y));
        coords.Add(geometryFactory.CreateCoordinateXY(arrowPoints[pointIndex, 0], arrowPoints[pointIndex, 1]));
        coords.Add(geometryFactory.CreateCoordinateXY(triangleP1X, triangleP1Y));
        lr = geometryFactory.CreateLinearRing(coords);
        polygon = geometryFactory.CreatePolygon(lr, null);
        MgPropertyCollection props2 = new MgPropertyCollection();
        props2.Add(new MgGeometryProperty("Location", reader.Write(polygon)));
        commands.Add(new MgInsertFeatures(dimensionLineLayer.GetFeatureClassName(), props2));

        if (commands.GetCount() > 0)
        {
            MgResourceIdentifier resId = new MgResourceIdentifier("Session:" +
                MGSessionID + "//" + dimensionLineLayer.GetName() + ".FeatureSource");
            ReleaseReader(featureService.UpdateFeatures(resId, commands, false), commands);

            dimensionLineLayer.SetVisible(true);
            dimensionLineLayer.ForceRefresh();
        }
    }

    /// <summary>
    /// Draw dimension line dimension label
    /// </summary>
    /// <param name="map"></param>
    /// <param name="dimensionLabelLayer"></param>
    /// <param name="startCoord"></param>
    /// <param name="endCoord"></param>
    /// <param name="textSize"></param>
    private void DrawDimensionLabel(MgMap map, MgResourceService resourceService, MgFeatureService featureService,
        MgLayer dimensionLabelLayer,
            MgCoordinate startCoord,
            MgCoordinate endCoord, int textSize)
    {
        // Adds one label feature for the line. Its text is the start-to-end distance converted to
        // meters, with two decimals in the current culture, so 12.3456 shows as 12.35 or 12,35.
        MgCoordinateSystemFactory csFactory = new MgCoordinateSystemFactory();
        string mapSrs = GetMapSRS(map);
        MgCoordinateSystem mgCs = csFactory.Create(mapSrs);
        MgCoordinateSystemMeasure measure = mgCs.GetMeasure();
        double distance = measure.GetDistance(startCoord, endCoord);
        distance = mgCs.ConvertCoordinateSystemUnitsToMeters(distance);

        MgAgfReaderWriter reader = new MgAgfReaderWriter();

        // Rotation follows the line: 90 degrees for vertical lines, whose slope GetSlope reports
        // as +Infinity, and 0 for horizontal ones. Otherwise it is atan(slope) in degrees, so
        // slope 1 gives 45 and slope -1 gives -45.
        double slope = GetSlope(startCoord, endCoord);
        double rotate = 0.0;
        if (double.IsPositiveInfinity(slope))
        {
            rotate = 90.0;
        }
        else if (slope == 0.0)
        {
            rotate = 0.0;
        }
        else
        {
            rotate = Math.Atan(slope) * 180.0 / Math.PI;
        }
        MgFeatureCommandCollection commands = new MgFeatureCommandCollection();
        MgGeometryFactory geometryFactory = new MgGeometryFactory();
        // The label sits at the midpoint, moved off the line by half the text size. For start
        // (0,0), end (10,0) and text size 2, the midpoint (5,0) becomes (5,1).
        MgCoordinate origin = geometryFactory.CreateCoordinateXY((startCoord.X + endCoord.X) / 2, (startCoord.Y + endCoord.Y) / 2);
        MgPoint point = geometryFactory.CreatePoint(AdjustLabelCoordinate(origin, slope, textSize / 2.0));
        MgPropertyCollection props = new MgPropertyCollection();
        props.Add(new MgStringProperty("Text", string.Format(CultureInfo.CurrentCulture, "{0:F2}", distance)));
        props.Add(new MgDoubleProperty("Rotation", rotate));
        // The slope and the unshifted midpoint are stored with the label, so UpdateLabelPosition
        // can move it again when the text size changes without needing the original line.
        props.Add(new MgDoubleProperty("Slope", slope));
        props.Add(new MgDoubleProperty("OriginX", origin.X));
        props.Add(new MgDoubleProperty("OriginY", origin.Y));
        props.Add(new MgGeometryProperty("Location", reader.Write(point)));
        commands.Add(new MgInsertFeatures(dimensionLabelLayer.GetFeatureClassName(), props));

        if (commands.GetCount() > 0)
        {
            MgResourceIdentifier resId = new MgResourceIdentifier("Session:" +
                MGSessionID + "//" + dimensionLabelLayer.GetName() + ".FeatureSource");
            ReleaseReader(featureService.UpdateFeatures(resId, commands, false), commands);

            dimensionLabelLayer.SetVisible(true);
            dimensionLabelLayer.ForceRefresh();
        }
    }

    /// <summary>
    /// Draw marking line label
    /// </summary>
    /// <param name="map"></param>
    /// <param name="markingLayer"></param>
    /// <param name="startCoord"></param>
    /// <param name="endCoord"></param>
    private void DrawMarkingLine(MgMap map, MgLayer markingLayer, 
                        MgCoordinate startCoord, 
                        MgCoordinate endCoord,
                        MgResourceService resourceService, MgFeatureService featureService)
    {
        // Places two Marking texts, 0.00 at the start and the start-to-end length in meters at the
        // end, both rotated perpendicular to the line and left-aligned. It then asks the client
        // for the next step by setting dimensionMode to NeedToMark.
        MgCoordinateSystemFactory csFactory = new MgCoordinateSystemFactory();
        string mapSrs = GetMapSRS(map);
        MgCoordinateSystem mgCs = csFactory.Create(mapSrs);
        MgCoordinateSystemMeasure measure = mgCs.GetMeasure();
        double distance = measure.GetDistance(startCoord, endCoord);
        distance = mgCs.ConvertCoordinateSystemUnitsToMeters(distance);

        MgAgfReaderWriter reader = new MgAgfReaderWriter();

        // The rotation is perpendicular to the line: 0 for vertical lines, 90 for horizontal ones,
        // otherwise atan(-1/slope) in degrees. Slope 1 gives -45 and slope 2 about -26.57.
        double slope = GetSlope(startCoord, endCoord);
        double rotate = 0.0;
        if (double.IsPositiveInfinity(slope))
        {
            rotate = 0.0;
        }
        else if (slope == 0.0)
        {
            rotate = 90.0;
        }
        else
        {
            rotate = Math.Atan(-1.0 / slope) * 180.0 / Math.PI;
        }
        MgFeatureCommandCollection commands = new MgFeatureCommandCollection();
        MgGeometryFactory geometryFactory = new MgGeometryFactory();
        MgPoint point = geometryFactory.CreatePoint(startCoord);
        MgPropertyCollection props = new MgPropertyCollection();
        // Formatting 0.0 with F2 gives 0.00, or 0,00 in a comma culture.
        props.Add(new MgStringProperty("Text", string.Format(CultureInfo.CurrentCulture, "{0:F2}", 0.0)));
        props.Add(new MgDoubleProperty("Rotation", rotate));
        props.Add(new MgStringProperty("HorzAlignment", "Left"));
        props.Add(new MgGeometryProperty("Location", reader.Write(point)));

        point = geometryFactory.CreatePoint(endCoord);
        MgPropertyCollection props2 = new MgPropertyCollection();
        props2.Add(new MgStringProperty("Text", string.Format(CultureInfo.CurrentCulture, "{0:F2}", distance)));
        props2.Add(new MgDoubleProperty("Rotation", rotate));
        props2.Add(new MgStringProperty("HorzAlignment", "Left"));
        props2.Add(new MgGeometryProperty("Location", reader.Write(point)));

        commands.Add(new MgInsertFeatures(markingLayer.GetFeatureClassName(), props));
        commands.Add(new MgInsertFeatures(markingLayer.GetFeatureClassName(), props2));
        if (commands.GetCount() > 0)
        {
            MgResourceIdentifier resId = new MgResourceIdentifier("Session:" +
                MGSessionID + "//" + markingLayer.GetName() + ".FeatureSource");
            ReleaseReader(featureService.UpdateFeatures(resId, commands, false), commands);

            markingLayer.SetVisible(true);
            markingLayer.ForceRefresh();
        }

        dimensionMode.Value = "NeedToMark";
    }

    /// <summary>
    /// Insert ortho line
    /// </summary>
    /// <param name="x"></param>
    /// <param name="y"></param>
    private void InsertOrthoLine(double x, double y)
    {
        // Runs only in Marking mode and needs the baseline stored by InsertLineString; without one
        // it does nothing. For the picked point it finds the foot of the perpendicular on the
        // baseline and writes the distance from the baseline start to that foot as a text at the
        // foot. It also draws the perpendicular from the foot to the point, labeled with its
        // length.
        if (0 != String.Compare(currentMode, "Marking"))
        {
            return;
        }

        string curSelectLayerName = listDrawlayers.SelectedItem.Text;
        if (null == curSelectLayerName)
        {
            return;
        }

        SortedList<string, DimensionLayer> drawLayers = GetCurrentDrawLayers();

        if (!drawLayers.ContainsKey(curSelectLayerName))
        {
            return;
        }

        DimensionLayer currDrawLayer = drawLayers[curSelectLayerName];

        try
        {
            InitializeWebTier();

            // Validate the MapGuide Session   
            MgUserInformation userInfo = new MgUserInformation(MGSessionID);

            MgSiteConnection siteConnection = new MgSiteConnection();
            siteConnection.Open(userInfo);

            MgResourceService resourceService = siteConnection.CreateService(MgServiceType.ResourceService) as MgResourceService;
            MgFeatureService featureService = siteConnection.CreateService(MgServiceType.FeatureService) as MgFeatureService;

            MgMap map = new MgMap();
            map.Open(resourceService, MapName);
            // The baseline is the last marking line stored under this session key, not necessarily
            // one from the selected layer.
            MgLineString baseLineString = (MgLineString)Session["Dimensioning_" + MGSessionID + "_MarkingBaseline"];
            if (null == baseLineString)
            {
                return;
            }

            MgGeometryFactory geomFactory = new MgGeometryFactory();
            // In Marking mode the line layer receives the perpendicular lines and the helper text
            // layer receives the distance texts.
            MgLayer bigOrthoLayer = GetLayerByName(map, currDrawLayer.LineLayerName);
            MgLayer smallOrthoLayer = GetLayerByName(map, currDrawLayer.AssistantLayerName);

            if (null != bigOrthoLayer && null != smallOrthoLayer)
            {
                // Real coordinate
                MgCoordinate orgOffset = geomFactory.CreateCoordinateXY(x, y);

                // With snapping on, the picked point moves to the nearest vertex within the snap
                // radius; otherwise it is used as clicked.
                if (currDrawLayer.Setting.needSnap == true)
                {
                    MgCoordinateCollection coords = new MgCoordinateCollection();
                    coords.Add(orgOffset);
                    MgCoordinateCollection snapCircleCoords = FindSnapPoints(resourceService, featureService, map, coords, currDrawLayer);
                    if (snapCircleCoords.GetCount() > 0)
                        orgOffset = snapCircleCoords.GetItem(0);
                }

                // Calculation
                MgCoordinateSystemFactory csFactory = new MgCoordinateSystemFactory();
                string mapSrs = GetMapSRS(map);
                MgCoordinateSystem mgCs = csFactory.Create(mapSrs);
                MgCoordinateSystemMeasure measure = mgCs.GetMeasure();

                MgCoordinate start = baseLineString.GetStartCoordinate();
                MgCoordinate end = baseLineString.GetEndCoordinate();
                // For ouput
                double[,] triangleP = new double[,] {
												{ start.GetX(), start.GetY() },
												{ end.GetX(), end.GetY() }
											};

                // v1 is the point's distance to the baseline end, v2 its distance to the start,
                // and BaselineLength the baseline's length, all in plain map units.
                double v1Length = Math.Sqrt(Math.Pow((triangleP[1, 1] - orgOffset.GetY()), 2) +
                    Math.Pow((triangleP[1, 0] - orgOffset.GetX()), 2));
                double v2Length = Math.Sqrt(Math.Pow((triangleP[0, 1] - orgOffset.GetY()), 2) +
                    Math.Pow((triangleP[0, 0] - orgOffset.GetX()), 2));
                double BaselineLength = Math.Sqrt(Math.Pow((triangleP[1, 1] - triangleP[0, 1]), 2) +
                    Math.Pow((triangleP[1, 0] - triangleP[0, 0]), 2));

                // By the law of cosines, x1 is the signed distance from the start to the foot of
                // the perpendicular along the baseline. For start (0,0), end (10,0) and point
                // (4,3): v2 = 5, v1 squared = 45 and BaselineLength = 10, so x1 = (25 + 100 - 45)
                // / 20 = 4 and the foot is (4,0).
                double x1 = (Math.Pow(v2Length, 2) + Math.Pow(BaselineLength, 2) - Math.Pow(v1Length, 2)) / (2 * BaselineLength);
                double x3 = Math.Sqrt(Math.Pow(v2Length, 2) - Math.Pow(x1, 2));

                // Unit direction of the baseline; the foot is the start moved x1 along it.
                double deltaY = (triangleP[1, 1] - triangleP[0, 1]) / BaselineLength;
                double deltaX = (triangleP[1, 0] - triangleP[0, 0]) / BaselineLength;
                double projectP_y = triangleP[0, 1] + deltaY * x1;
                double projectP_x = triangleP[0, 0] + deltaX * x1;

                // Comparing X with S tells which side of the directed baseline the point is on. In
                // the example S = 0 and X = 4*0 + 3*(0-10) = -30, so X < S and the point is on the
                // left (0) of the line from (0,0) to (10,0); equality means the point is on the
                // line (2).
                double S = triangleP[0, 0] * triangleP[1, 1] - triangleP[1, 0] * triangleP[0, 1];
                double X = orgOffset.GetX() * (triangleP[1, 1] - triangleP[0, 1]) +
                            orgOffset.GetY() * (triangleP[0, 0] - triangleP[1, 0]);
                // Left - 0, Right - 1, on - 2
                int leftRight = 2;
                if (X < S)
                {
                    leftRight = 0;
                }
                else if (X > S)
                {
                    leftRight = 1;
                }
                else if (X == S)
                {
                    leftRight = 2;
                }

                // offset
                MgCoordinate projectP = geomFactory.CreateCoordinateXY(projectP_x, projectP_y);

                // rotate
                double slope = GetSlope(start, end);
                double rotate = 0.0;
                if (double.IsPositiveInfinity(slope))
                {
                    rotate = 0.0;
                }
                else if (slope == 0.0)
                {
                    rotate = 90.0;
                }
                else
                {
                    rotate = Math.Atan(-1.0 / slope) * 180.0 / Math.PI;
                }

                // Distance along the baseline from the start to the foot, taken as the total
                // length minus the foot-to-end distance: 10 - 6 = 4 in the example, shown as 4.00
                // after conversion to meters.
                double bigOrthLength = measure.GetDistance(start, end)
                                    - measure.GetDistance(projectP, end);

                string alignment = "Center";
                // The horizontal alignment of the distance text depends on the side and on the
                // baseline's direction and slope; a point on the line keeps Center. In the example
                // the point is on the left, start.X < end.X and the slope is 0, so the text is
                // Right-aligned and rotated 90 degrees.
                switch (leftRight)
                {
                    case 0:
                        // ||
                        if (start.X == end.X)
                        {
                            if (start.Y < end.Y)
                            {
                                alignment = "Left";
                            }
                            else
                            {
                                alignment = "Right";
                            }
                        }
                        // |/
                        else if (start.X < end.X)
                        {
                            if (slope > 0.0)
                            {
                                alignment = "Left";
                            }
                            else
                            {
                                alignment = "Right";
                            }
                        }
                        // |\
                        else
                        {
                            if (slope > 0.0)
                            {
                                alignment = "Right";
                            }
                            else
                            {
                                alignment = "Left";
                            }
                        }
                        break;
                    case 1:
                        if (start.X == end.X)
                        {
                            if (start.Y < end.Y)
                            {
                                alignment = "Right";
                            }
                            else
                            {
                                alignment = "Left";
                            }
                        }
                        else if (start.X < end.X)
                        {
                            if (slope > 0.0)
                            {
                                alignment = "Right";
                            }
                            else
                            {
                                alignment = "Left";
                            }
                        }
                        else
                        {
                            if (slope > 0.0)
                            {
                                alignment = "Left";
                            }
                            else
                            {
                                alignment = "Right";
                            }
                        }
                        break;
                    case 2:
                        break;
                }

                MgAgfReaderWriter reader = new MgAgfReaderWriter();
                MgFeatureCommandCollection commands = new MgFeatureCommandCollection();
                MgPropertyCollection props = new MgPropertyCollection();
                bigOrthLength = mgCs.ConvertCoordinateSystemUnitsToMeters(bigOrthLength);
                props.Add(new MgStringProperty("Text", string.Format(CultureInfo.CurrentCulture, "{0:F2}", bigOrthLength)));
                props.Add(new MgDoubleProperty("Rotation", rotate));
                props.Add(new MgStringProperty("HorzAlignment", alignment));
                // The distance text goes into the helper text layer at the foot of the
                // perpendicular.
                props.Add(new MgGeometryProperty("Location", reader.Write(geomFactory.CreatePoint(projectP))));
                string smallClassName = smallOrthoLayer.GetFeatureClassName();
                commands.Add(new MgInsertFeatures(smallClassName, props));
                if (commands.GetCount() > 0)
                {
                    MgResourceIdentifier resId = new MgResourceIdentifier("Session:" +
                        MGSessionID + "//" + smallOrthoLayer.GetName() + ".FeatureSource");
                    ReleaseReader(featureService.UpdateFeatures(resId, commands, false), commands);

                    smallOrthoLayer.SetVisible(true);
                    smallOrthoLayer.ForceRefresh();

                }
                // The command list is reused for the line layer, so it is cleared once the text
                // insert has been sent.
                commands.Clear();

                MgCoordinateCollection coords2 = new MgCoordinateCollection();
                coords2.Add(projectP);
                coords2.Add(orgOffset);
                MgLineString lineString2 = geomFactory.CreateLineString(coords2);
                // The perpendicular's own length, from the foot to the point: 3 in the example,
                // shown as 3.00 in a meter-based map.
                bigOrthLength = measure.GetDistance(projectP, orgOffset);
                bigOrthLength = mgCs.ConvertCoordinateSystemUnitsToMeters(bigOrthLength);
                MgPropertyCollection props3 = new MgPropertyCollection();
                props3.Add(new MgStringProperty("Text", string.Format(CultureInfo.CurrentCulture, "{0:F2}", bigOrthLength)));
                props3.Add(new MgGeometryProperty("Location", reader.Write(lineString2)));
                string className = bigOrthoLayer.GetFeatureClassName();
                commands.Add(new MgInsertFeatures(className, props3));

                double m = measure.GetDistance(start, end);
                double v1 = measure.GetDistance(start, projectP);
                double v2 = measure.GetDistance(end, projectP);
                // The two distances from the foot add up to the baseline length when the foot lies
                // between start and end. Otherwise an extra unlabeled line from the end to the
                // foot is added, extending the baseline on the map.
                if (v1 + v2 > m)
                {
                    coords2.Clear();
                    coords2.Add(end);
                    coords2.Add(projectP);
                    lineString2 = geomFactory.CreateLineString(coords2);
                    MgPropertyCollection props2 = new MgPropertyCollection();
                    props2.Add(new MgStringProperty("Text", ""));
                    props2.Add(new MgGeometryProperty("Location", reader.Write(lineString2)));
                    commands.Add(new MgInsertFeatures(className, props2));
                }

                if (commands.GetCount() > 0)
                {
                    MgResourceIdentifier resId = new MgResourceIdentifier("Session:" +
                        MGSessionID + "//" + bigOrthoLayer.GetName() + ".FeatureSource");
                    ReleaseReader(featureService.UpdateFeatures(resId, commands, false), commands);

                    bigOrthoLayer.SetVisible(true);
                    bigOrthoLayer.ForceRefresh();

                }

                map.Save(resourceService);
                // The snap circle around the picked point stays until the next Marking message or
                // RemoveSnapPoints hides it.
                if (currDrawLayer.Setting.needSnap == true)
                {
                    coords2.Clear();
                    coords2.Add(orgOffset);
                    DrawSnapCircle(resourceService, featureService, map, coords2, currDrawLayer.Setting.snapRatio, true);
                }

                if (!this.ClientScript.IsStartupScriptRegistered("RefreshMap"))
                {
                    StringBuilder startupScript = new StringBuilder();
                    startupScript.AppendLine("<script type='text/javascript'>");
                    startupScript.AppendLine("\t RefreshMap();");
                    startupScript.AppendLine("</script>");
                    this.ClientScript.RegisterStartupScript(this.GetType(), "RefreshMap", startupScript.ToString());
                }

                // NeedToMark asks the client for the next point; on failure the catch blocks set
                // the mode back to None.
                dimensionMode.Value = "NeedToMark";
            }
        }
        catch (MgException ex)
        {
            WriteMessageToCommandline(ex.GetExceptionMessage() + "\t" + ex.GetDetails());
            dimensionMode.Value = "None";
        }
        catch (Exception ex)
        {
            WriteMessageToCommandline(ex.Message);
            dimensionMode.Value = "None";
        }
    }

    /// <summary>
    /// Digitize four lines
    /// </summary>
    private void DigitizeMarkingPoint()
    {
        // Hides the marking line's snap circles before point picking starts, then registers the
        // client script that switches to point digitizing with a status prompt.
        RemoveSnapPoints();
        if (!this.ClientScript.IsStartupScriptRegistered("DigitizPoint"))
        {
            StringBuilder startupScript = new StringBuilder();
            startupScript.AppendLine("<script type='text/javascript'>");
            startupScript.AppendLine("if( typeof(self.top.frames[1].SetWebStatusMsg)!='undefined' && self.top.frames[1].SetWebStatusMsg != null)");
            startupScript.AppendLine("\tself.top.frames[1].SetWebStatusMsg('" + Resources.Resource.DigitizeMarkingPoints + "');");
            startupScript.AppendLine("\t else self.top.frames[1].frames[1].SetWebStatusMsg('" + Resources.Resource.DigitizeMarkingPoints + "');");
            startupScript.AppendLine("\t DigitizePoint();");
            startupScript.AppendLine("</script>");
            this.ClientScript.RegisterStartupScript(this.GetType(), "DigitizPoint", startupScript.ToString());
        }
    }

    /// <summary>
    /// Get slope
    /// </summary>
    /// <param name="startCoord"></param>
    /// <param name="endCoord"></param>
    /// <returns></returns>
    private double GetSlope(MgCoordinate startCoord, MgCoordinate endCoord)
    {
        // Returns dy over dx, so (0,0) to (4,2) gives 0.5. A zero dx gives +Infinity whatever the
        // sign of dy, even when both points coincide; callers test for +Infinity to detect
        // vertical lines.
        double dy = endCoord.GetY() - startCoord.GetY();
        double dx = endCoord.GetX() - startCoord.GetX();
        if (dx == 0.0)
        {
            return double.PositiveInfinity;
        }
        else
        {
            return dy / dx;
        }
    }
    /// <summary>
    ///  Set point index
    /// </summary>
    /// <param name="index"></param>
    /// <param name="startCoord"></param>
    /// <param name="endCoord"></param>
    private void SetPointIndex(int index, MgCoordinate startCoord, MgCoordinate endCoord)
    {
        // The first three branches together cover every case with end.X < start.X, and all give
        // the same mapping: arrow 0 at the start (row 0) and arrow 1 at the end (row 1). Otherwise
        // the mapping is reversed, so arrow 0 always sits at the end with the larger X.
        if (startCoord.GetY() > endCoord.GetY() && endCoord.GetX() < startCoord.GetX())
        {
            if (index != 0)
            {
                pointIndex = 1;//1
            }
            else
            {
                pointIndex = 0;//0
            }
        }
        else if (startCoord.GetY() < endCoord.GetY() && endCoord.GetX() < startCoord.GetX())
        {
            if (index != 0)
            {
                pointIndex = 1;//1
            }
            else
            {
                pointIndex = 0;//0
            }
        }
        else if (startCoord.GetY() == endCoord.GetY() && endCoord.GetX() < startCoord.GetX())
        {
            if (index != 0)
            {
                pointIndex = 1;//1
            }
            else
            {
                pointIndex = 0;//0
            }
        }
        else
        {
            if (index != 0)
            {
                pointIndex = 0;//0
            }
            else
            {
                pointIndex = 1;//1
            }
        }
    }

    /// <summary>
    /// Get triangle coord
    /// </summary>
    /// <param name="index"></param>
    /// <param name="startCoord"></param>
    /// <param name="endCoord"></param>
    /// <param name="triangleLen"></param>
    private void GetTriangleCoord(int index, MgCoordinate startCoord, MgCoordinate endCoord, double triangleLen)
    {
        // The rows are refilled from the given line on each call, so pointIndex selects the tip of
        // this very line.
        arrowPoints[0, 0] = startCoord.GetX();
        arrowPoints[0, 1] = startCoord.GetY();
        arrowPoints[1, 0] = endCoord.GetX();
        arrowPoints[1, 1] = endCoord.GetY();
        // Vertical lines, where DY/DX cannot be taken, get -90 degrees when they run downward and
        // +90 otherwise. Any other line gets atan(DY/DX), which lies strictly between -90 and 90
        // degrees.
        double lineAngle = (startCoord.GetY() > endCoord.GetY() ? -1 : 1) * Math.PI / 2;
        double DY = endCoord.GetY() - startCoord.GetY();
        double DX = endCoord.GetX() - startCoord.GetX();
        if (DX != 0)
        {
            lineAngle = Math.Atan(DY / DX);
        }
        // For a horizontal line from (0,0) to (10,0) with triangleLen 1, lineAngle is 0, so dt =
        // sin 20° ≈ 0.342 and dt1 below works out to cos 20° ≈ 0.940.
        double dt = triangleLen * Math.Sin(lineAngle + OffsetAngle);
        // dt / tan(a) equals triangleLen·cos(a), so P1 lies triangleLen away from the tip at angle
        // lineAngle + 20°.
        double dt1 = dt / Math.Tan(lineAngle + OffsetAngle);
        // Arrow 1 adds the offset and arrow 0 subtracts it, so each first corner lies back along
        // the line toward the other end. For arrow 0 with its tip at (10,0) this gives P1 ≈
        // (9.060, -0.342).
        if (index != 0)
        {
            triangleP1X = arrowPoints[pointIndex, 0] + dt1;
            triangleP1Y = arrowPoints[pointIndex, 1] + dt;
        }
        else
        {
            triangleP1X = arrowPoints[pointIndex, 0] - dt1;
            triangleP1Y = arrowPoints[pointIndex, 1] - dt;
        }

        // The second side lies 20 degrees on the other side of the line; its components are taken
        // as magnitudes here.
        dt = Math.Abs(triangleLen * Math.Sin(lineAngle - OffsetAngle));
        dt1 = Math.Abs(dt / Math.Tan(lineAngle - OffsetAngle));
        // From here lineAngle is in degrees. The branches below choose the sign for the second corner
        // at angle lineAngle - 20°, whose components were made positive by Math.Abs.
        lineAngle = lineAngle * 180.0 / Math.PI;
        double RP = 20;
        // Each branch restores the signs that Math.Abs removed, so P2 = tip ± triangleLen·(cos(a −
        // 20°), sin(a − 20°)), with the same sign choice as P1. In the horizontal example a − 20 =
        // −20 falls in the last branch, and arrow 0 gets P2 ≈ (9.060, 0.342), a triangle symmetric
        // about the line.
        if ((lineAngle - RP) > 0.0)
        {
            if (index != 0)
            {
                triangleP2X = arrowPoints[pointIndex, 0] + dt1;
                triangleP2Y = arrowPoints[pointIndex, 1] + dt;
            }
            else
            {
                triangleP2X = arrowPoints[pointIndex, 0] - dt1;
                triangleP2Y = arrowPoints[pointIndex, 1] - dt;
            }
        }
        else if ((lineAngle - RP) < -90.0)
        {
            if (index != 0)
            {
                triangleP2X = arrowPoints[pointIndex, 0] - dt1;
                triangleP2Y = arrowPoints[pointIndex, 1] - dt;
            }
            else
            {
                triangleP2X = arrowPoints[pointIndex, 0] + dt1;
                triangleP2Y = arrowPoints[pointIndex, 1] + dt;
            }
        }
        else
        {
            if (index != 0)
            {
                triangleP2X = arrowPoints[pointIndex, 0] + dt1;
                triangleP2Y = arrowPoints[pointIndex, 1] - dt;
            }
            else
            {
                triangleP2X = arrowPoints[pointIndex, 0] - dt1;
                triangleP2Y = arrowPoints[pointIndex, 1] + dt;
            }
        }
    }

    private void DrawSnapCircle(MgResourceService resourceService, MgFeatureService featureService, MgMap map, MgCoordinateCollection snapCoords,
                    double radius, bool removeOnClient)
    {
        // Replaces the contents of the snap circle layer: it deletes every feature with ID >= 0,
        // moves the layer to the top and inserts one circle of the given radius in meters around
        // each coordinate. If the snap layer is not in the map it does nothing.
        string snapLayerName = "Dimensioning_SnapCircleLayer";
        MgLayer snapLayer = GetLayerByName(map, snapLayerName);
        if (snapLayer == null)
            return;

        string className = snapLayer.GetFeatureClassName();
        string filter = "ID>=0";
        string resourceId = snapLayer.GetFeatureSourceId();
        MgResourceIdentifier id = new MgResourceIdentifier(resourceId);
        MgFeatureCommandCollection commands = new MgFeatureCommandCollection();
        commands.Add(new MgDeleteFeatures(className, filter.ToString()));
        if (commands.GetCount() > 0)
        {
            ReleaseReader(featureService.UpdateFeatures(id, commands, false), commands);
            snapLayer.ForceRefresh();
            map.Save(resourceService);
        }

        MoveLayerToFirst(map.GetLayers(), snapLayer);

        // InsertCircle saves the map after each circle, so a line with three vertices causes three
        // saves in addition to the one after the delete.
        for (int i = 0; i < snapCoords.GetCount(); i++)
        {
            MgCoordinate snapCoord = snapCoords.GetItem(i);
            InsertCircle(resourceService, featureService, map,
                snapCoord.GetX(), snapCoord.GetY(), radius);
        }

        // When the caller sets removeOnClient, the page leaves the circles for later hiding.
        // Otherwise a client timer calls removeSnapCircleObject after 1000 ms.
        if (!removeOnClient)
        {
            if (!this.ClientScript.IsStartupScriptRegistered("RemoveSnapPoints"))
            {
                StringBuilder startupScript = new StringBuilder();
                startupScript.AppendLine("<script type='text/javascript'>");
                startupScript.AppendLine("\t window.setTimeout('removeSnapCircleObject()',1000);");
                startupScript.AppendLine("</script>");
                this.ClientScript.RegisterStartupScript(this.GetType(), "RemoveSnapPoints", startupScript.ToString());
            }
        }
    }

    private void RemoveSnapPoints()
    {
        // Hides the snap circle layer without deleting its features; the next DrawSnapCircle
        // deletes them, and InsertCircle makes the layer visible again.
        try
        {
            InitializeWebTier();

            // Validate the MapGuide Session   
            MgUserInformation userInfo = new MgUserInformation(MGSessionID);

            MgSiteConnection siteConnection = new MgSiteConnection();
            siteConnection.Open(userInfo);

            MgResourceService resourceService = siteConnection.CreateService(MgServiceType.ResourceService) as MgResourceService;
            MgFeatureService featureService = siteConnection.CreateService(MgServiceType.FeatureService) as MgFeatureService;

            MgMap map = new MgMap();
            map.Open(resourceService, MapName);
            string snapLayerName = "Dimensioning_SnapCircleLayer";
            MgLayer snapLayer = GetLayerByName(map, snapLayerName);
            if (snapLayer != null)
            {
                snapLayer.SetVisible(false);
                map.Save(resourceService);
                if (!this.ClientScript.IsStartupScriptRegistered("RefreshMap"))
                {
                    StringBuilder startupScript = new StringBuilder();
                    startupScript.AppendLine("<script type='text/javascript'>");
                    startupScript.AppendLine("\t RefreshMap();");
                    startupScript.AppendLine("</script>");
                    this.ClientScript.RegisterStartupScript(this.GetType(), "RefreshMap", startupScript.ToString());
                }
            }
        }
        catch (MgException ex)
        {
            WriteMessageToCommandline(ex.GetExceptionMessage() + "\t" + ex.GetDetails());
        }
        catch (Exception ex)
        {
            WriteMessageToCommandline(ex.Message);
        }
    }
    /// <summary>
    /// Insert a circle
    /// </summary>
    /// <param name="centerX"></param>
    /// <param name="centerY"></param>
    /// <param name="radius"></param>
    private void InsertCircle(MgResourceService resourceService, MgFeatureService featureService, MgMap map, double centerX, double centerY, double radius)
    {
        // Inserts one circle as a curve string of two arcs: the upper arc runs from the left point
        // through the top to the right point, and the lower arc runs back through the bottom.
        // Center (100,50) and radius 5 map units give arcs through (95,50), (100,55), (105,50) and
        // back through (100,45).
        string sessionID = MGSessionID;
        string snapLayerName = "Dimensioning_SnapCircleLayer";
        MgLayer snapLayer = GetLayerByName(map, snapLayerName);
        if (snapLayer == null)
            return;

        // Obtain the MapGuide coordinate system
        MgCoordinateSystemFactory csFactory = new MgCoordinateSystemFactory();
        // Get map srs
        string mapSrs = GetMapSRS(map);
        MgCoordinateSystem mgCs = csFactory.Create(mapSrs);
        // The radius arrives in meters and is converted to map units before the arc points are
        // built.
        radius = mgCs.ConvertMetersToCoordinateSystemUnits(radius);

        MgFeatureCommandCollection commands = new MgFeatureCommandCollection();
        MgPropertyCollection props = new MgPropertyCollection();

        MgGeometryFactory geometryFactory = new MgGeometryFactory();
        MgCurveSegmentCollection curSegs = new MgCurveSegmentCollection();
        MgCoordinate start = geometryFactory.CreateCoordinateXY(centerX - radius, centerY);
        MgCoordinate end = geometryFactory.CreateCoordinateXY(centerX + radius, centerY);
        MgCoordinate mid = geometryFactory.CreateCoordinateXY(centerX, centerY + radius);
        MgArcSegment left = geometryFactory.CreateArcSegment(start, end, mid);

        mid = geometryFactory.CreateCoordinateXY(centerX, centerY - radius);
        MgArcSegment right = geometryFactory.CreateArcSegment(end, start, mid);
        curSegs.Add(left);
        curSegs.Add(right);
        MgCurveString curString = geometryFactory.CreateCurveString(curSegs);

        MgAgfReaderWriter reader = new MgAgfReaderWriter();
        props.Add(new MgGeometryProperty("Location", reader.Write(curString)));
        string className = snapLayer.GetFeatureClassName();
        // The commands are applied in sequence
        commands.Add(new MgInsertFeatures(className, props));

        if (commands.GetCount() > 0)
        {
            MgResourceIdentifier resId = new MgResourceIdentifier("Session:" + MGSessionID + "//" + snapLayer.GetName() + ".FeatureSource");
            ReleaseReader(featureService.UpdateFeatures(resId, commands, false), commands);
            snapLayer.SetVisible(true);
            snapLayer.ForceRefresh();

            map.Save(resourceService);

        }
    }

    /// <summary>
    /// Find snap point
    /// </summary>
    /// <param name="coords"></param>
    /// <param name="drawLayer"></param>
    /// <returns></returns>
    private MgCoordinateCollection FindSnapPoints(MgResourceService resourceService, MgFeatureService featureService, MgMap map, MgCoordinateCollection coords,
        DimensionLayer drawLayer)
    {
        // Query the drawing layer
        MgFeatureQueryOptions featureQuery = new MgFeatureQueryOptions();
        // For each input point it builds a circle polygon of the snap radius and queries every
        // visible library layer that has a geometry property for features intersecting that
        // circle. The closest vertex of those features within the radius replaces the point.
        // Layers whose definitions live in the session repository are skipped, and that includes
        // every layer this page creates.
        MgAgfReaderWriter reader = new MgAgfReaderWriter();

        // Obtain the MapGuide coordinate system
        MgCoordinateSystemFactory csFactory = new MgCoordinateSystemFactory();
        // Get map srs
        string mapSrs = GetMapSRS(map);
        MgCoordinateSystem mgCs = csFactory.Create(mapSrs);
        MgCoordinateSystemMeasure measure = mgCs.GetMeasure();

        MgCoordinateCollection returned = new MgCoordinateCollection();

        MgGeometryFactory geometryFactory = new MgGeometryFactory();
        double radius = drawLayer.Setting.snapRatio;
        // snapRatio is in meters; 5 becomes 5 map units in a meter-based map.
        radius = mgCs.ConvertMetersToCoordinateSystemUnits(radius);

        for (int i = 0; i < coords.GetCount(); i++)
        {
            MgCoordinate orgPoint = coords.GetItem(i);
            MgCurveSegmentCollection segs = new MgCurveSegmentCollection();
            MgCoordinate start = geometryFactory.CreateCoordinateXY(orgPoint.GetX() - radius, orgPoint.GetY());
            MgCoordinate end = geometryFactory.CreateCoordinateXY(orgPoint.GetX() + radius, orgPoint.GetY());
            MgCoordinate mid = geometryFactory.CreateCoordinateXY(orgPoint.GetX(), orgPoint.GetY() + radius);
            MgArcSegment left = geometryFactory.CreateArcSegment(start, end, mid);

            mid = geometryFactory.CreateCoordinateXY(orgPoint.GetX(), orgPoint.GetY() - radius);
            MgArcSegment right = geometryFactory.CreateArcSegment(end, start, mid);
            segs.Add(left);
            segs.Add(right);
            MgCurvePolygon polygon = geometryFactory.CreateCurvePolygon(geometryFactory.CreateCurveRing(segs), null);

            MgCoordinate snapPoint = null;
            // Reset for each input point. Only vertices strictly closer than the radius are kept,
            // so a vertex exactly at the radius is not used.
            minDistance = radius;

            MgLayerCollection layers = map.GetLayers();
            int count = layers.GetCount();
            for (int index = 0; index < count; index++)
            {
                MgLayer layer = layers.GetItem(index) as MgLayer;
                string layerName = layer.GetName();
                // Library layers report the Library repository type, while layers created in the
                // session report Session.
                string strType = layer.GetLayerDefinition().GetRepositoryType();
                if (strType.CompareTo("Session") == 0)
                {
                    continue;
                }
                if (!layer.IsVisible())
                {
                    continue;
                }

                string geometryName = layer.GetFeatureGeometryName();
                if (0 == geometryName.Length)
                {
                    continue;
                }
                featureQuery.SetSpatialFilter(geometryName, polygon, MgFeatureSpatialOperations.Intersects);
                MgResourceIdentifier id = new MgResourceIdentifier(layer.GetFeatureSourceId());
                MgFeatureReader cursor = featureService.SelectFeatures(id, layer.GetFeatureClassName(), featureQuery);
                // Each helper returns a coordinate only when it lowered minDistance, so the last
                // non-null result over all features and layers is the nearest vertex.
                while (cursor.ReadNext())
                {
                    MgByteReader geomReader = cursor.GetGeometry(geometryName);
                    MgGeometry geomObj = reader.Read(geomReader);
                    MgCoordinate coord = FindOneSnapPoint(geomObj, orgPoint, measure);
                    if (coord != null)
                    {
                        snapPoint = coord;
                    }
                }
                cursor.Close();
            }
            if (snapPoint == null)
            {
                returned.Add(orgPoint);
            }
            else
            {
                returned.Add(snapPoint);
            }
        }

        return returned;
    }

    /// <summary>
    /// Find snap point
    /// </summary>
    /// <param name="geomObj"></param>
    /// <param name="orgPoint"></param>
    /// <param name="measure"></param>
    /// <returns></returns>
    private MgCoordinate FindOneSnapPoint(MgGeometry geomObj, MgCoordinate orgPoint, MgCoordinateSystemMeasure measure)
    {
        // Collects candidate vertices according to the geometry type. Collections recurse into
        // their members and keep the result of the last member that found a closer vertex. Curve
        // strings contribute only segment start and end points, not points along the arcs, and
        // types not listed return null.
        MgCoordinate coord = null;

        switch (geomObj.GetGeometryType())
        {
            case MgGeometryType.CurvePolygon:
                {
                    MgCurvePolygon geomObjCurvePolygon = (MgCurvePolygon)geomObj;
                    // Only the exterior ring of a curve polygon is searched; interior rings are
                    // not examined.
                    MgCurveRing curveRing = geomObjCurvePolygon.GetExteriorRing();
                    MgCoordinateIterator iter = curveRing.GetCoordinates();
                    coord = FindCoordinatesSnapPoint(iter, orgPoint, measure);
                    break;
                }
            case MgGeometryType.CurveString:
                {
                    MgCurveString geomObjCurveString = (MgCurveString)geomObj;
                    for (int i = 0; i < geomObjCurveString.GetCount(); i++)
                    {
                        MgCurveSegment segment = geomObjCurveString.GetSegment(i);
                        MgCoordinate tmp = FindCurveSegmentSnapPoint(segment, orgPoint, measure);
                        if (tmp != null)
                        {
                            coord = tmp;
                        }
                    }
                    break;
                }
            case MgGeometryType.LineString:
                {
                    MgLineString geomObjLineString = (MgLineString)geomObj;
                    coord = FindLineStringSnapPoint(geomObjLineString, orgPoint, measure);
                    break;
                }
            case MgGeometryType.MultiCurvePolygon:
                {
                    MgMultiCurvePolygon geomObjMultiCurvePolygon = (MgMultiCurvePolygon)geomObj;
                    for (int i = 0; i < geomObjMultiCurvePolygon.GetCount(); i++)
                    {
                        MgCurvePolygon geomObjCurvePolygon = geomObjMultiCurvePolygon.GetCurvePolygon(i);
                        MgCoordinateIterator iter = geomObjCurvePolygon.GetCoordinates();
                        MgCoordinate tmp = FindCoordinatesSnapPoint(iter, orgPoint, measure);
                        if (tmp != null)
                        {
                            coord = tmp;
                        }
                    }
                    break;
                }
            case MgGeometryType.MultiCurveString:
                {
                    MgMultiCurveString geomObjMultiCurveString = (MgMultiCurveString)geomObj;
                    for (int i = 0; i < geomObjMultiCurveString.GetCount(); i++)
                    {
                        MgCurveString geomObjCurveString = geomObjMultiCurveString.GetCurveString(i);
                        for (int j = 0; j < geomObjCurveString.GetCount(); j++)
                        {
                            MgCurveSegment segment = geomObjCurveString.GetSegment(j);
                            MgCoordinate tmp = FindCurveSegmentSnapPoint(segment, orgPoint, measure);
                            if (tmp != null)
                            {
                                coord = tmp;
                            }
                        }
                    }
                    break;
                }
            case MgGeometryType.MultiGeometry:
                {
                    MgMultiGeometry geomObjMultiGeometry = (MgMultiGeometry)geomObj;
                    for (int i = 0; i < geomObjMultiGeometry.GetCount(); i++)
                    {
                        MgGeometry geomObjGeometry = geomObjMultiGeometry.GetGeometry(i);
                        MgCoordinate tmp = FindOneSnapPoint(geomObjGeometry, orgPoint, measure);
                        if (tmp != null)
                        {
                            coord = tmp;
                        }
                    }
                    break;
                }
            case MgGeometryType.MultiLineString:
                {
                    MgMultiLineString geomObjMultiLineString = (MgMultiLineString)geomObj;
                    for (int i = 0; i < geomObjMultiLineString.GetCount(); i++)
                    {
                        MgLineString lineString = geomObjMultiLineString.GetLineString(i);
                        MgCoordinate tmp = FindLineStringSnapPoint(lineString, orgPoint, measure);
                        if (tmp != null)
                        {
                            coord = tmp;
                        }
                    }
                    break;
                }
            case MgGeometryType.MultiPoint:
                {
                    MgMultiPoint geomObjMultiPoint = (MgMultiPoint)geomObj;
                    for (int i = 0; i < geomObjMultiPoint.GetCount(); i++)
                    {
                        MgCoordinateIterator iter = geomObjMultiPoint.GetPoint(i).GetCoordinates();
                        MgCoordinate tmp = FindCoordinatesSnapPoint(iter, orgPoint, measure);
                        if (tmp != null)
                        {
                            coord = tmp;
                        }
                    }
                    break;
                }
            case MgGeometryType.MultiPolygon:
                {
                    MgMultiPolygon geomObjMultiPolygon = (MgMultiPolygon)geomObj;
                    for (int i = 0; i < geomObjMultiPolygon.GetCount(); i++)
                    {
                        MgCoordinateIterator iter = geomObjMultiPolygon.GetPolygon(i).GetCoordinates();
                        MgCoordinate tmp = FindCoordinatesSnapPoint(iter, orgPoint, measure);
                        if (tmp != null)
                        {
                            coord = tmp;
                        }
                    }
                    break;
                }
            case MgGeometryType.Point:
                {
                    MgPoint geomObjPoint = (MgPoint)geomObj;
                    MgCoordinateIterator iter = geomObjPoint.GetCoordinates();
                    coord = FindCoordinatesSnapPoint(iter, orgPoint, measure);
                    break;
                }
            case MgGeometryType.Polygon:
                {
                    MgPolygon geomObjPolygon = (MgPolygon)geomObj;
                    MgCoordinateIterator iter = geomObjPolygon.GetCoordinates();
                    coord = FindCoordinatesSnapPoint(iter, orgPoint, measure);
                    break;
                }
        }

        return coord;
    }

    private MgCoordinate FindLineStringSnapPoint(MgLineString lineString, MgCoordinate orgPoint, MgCoordinateSystemMeasure measure)
    {
        // Every vertex is a candidate, but points between vertices are not. With minDistance 5 and
        // the origin at (0,0), a vertex at (3,4), exactly 5 away, is skipped, while one at (1,1),
        // about 1.41 away, is taken and lowers minDistance to 1.41.
        MgCoordinateIterator iter = lineString.GetCoordinates();
        MgCoordinate coord = null;
        while (iter.MoveNext())
        {
            MgCoordinate tmp = iter.GetCurrent();
            double distance = measure.GetDistance(orgPoint, tmp);
            if (distance < minDistance)
            {
                minDistance = distance;
                coord = tmp;
            }
        }

        return coord;
    }

    private MgCoordinate FindCurveSegmentSnapPoint(MgCurveSegment segment, MgCoordinate orgPoint, MgCoordinateSystemMeasure measure)
    {
        // Only the two end points of a segment are tested.
        MgCoordinate tmp = segment.GetStartCoordinate();
        MgCoordinate coord = null;
        double distance = measure.GetDistance(orgPoint, tmp);
        if (distance < minDistance)
        {
            minDistance = distance;
            coord = tmp;
        }

        tmp = segment.GetEndCoordinate();
        distance = measure.GetDistance(orgPoint, tmp);
        if (distance < minDistance)
        {
            minDistance = distance;
            coord = tmp;
        }

        return coord;
    }

    private MgCoordinate FindCoordinatesSnapPoint(MgCoordinateIterator coordIterator, MgCoordinate orgPoint, MgCoordinateSystemMeasure measure)
    {
        // Applies the same vertex test as FindLineStringSnapPoint, but over any coordinate
        // iterator.
        MgCoordinate coord = null;
        while (coordIterator.MoveNext())
        {
            MgCoordinate tmp = coordIterator.GetCurrent();
            double distance = measure.GetDistance(orgPoint, tmp);
            if (distance < minDistance)
            {
                minDistance = distance;
                coord = tmp;
            }
        }

        return coord;
    }

    /// <summary>
    /// Initialize web tier
    /// </summary>
    private void InitializeWebTier()
    {
        // Loads the MapGuide web tier configuration from webconfig.ini in the folder above the
        // application's physical path; the handlers call this before opening a site connection.
        string applicationPath = Request.ServerVariables["APPL_PHYSICAL_PATH"];

        string webConfig = applicationPath + @"..\webconfig.ini";

        // Set the connection information for localhost
        // MapGuide Site Server
        MapGuideApi.MgInitializeWebTier(webConfig);
    }

    /// <summary>
    /// Get current drawings
    /// </summary>
    /// <returns></returns>
    SortedList<string, DimensionLayer> GetCurrentDrawLayers()
    {
        // Returns the session list for the current mode, or null when the mode matches neither
        // name; the comparison is case-sensitive.
        SortedList<string, DimensionLayer> drawLayers = null;
        if (0 == String.Compare(currentMode, "DimensionLine"))
        {
            drawLayers = (SortedList<string, DimensionLayer>)Session["Dimensioning_" + MGSessionID + "_LineLayers"];
        }
        else if (0 == String.Compare(currentMode, "Marking"))
        {
            drawLayers = (SortedList<string, DimensionLayer>)Session["Dimensioning_" + MGSessionID + "_MarkingLayers"];
        }

        return drawLayers;
    }

    /// <summary>
    /// Get current marking setting
    /// </summary>
    /// <returns></returns>
    DimensioningSettings GetCurrentSetting()
    {
        // Makes the same choice as GetCurrentDrawLayers, for the per-mode settings object.
        DimensioningSettings settings = null;
        if (0 == String.Compare(currentMode, "DimensionLine"))
        {
            settings = (DimensioningSettings)Session["Dimensioning_" + MGSessionID + "_LineSetting"];
        }
        else if (0 == String.Compare(currentMode, "Marking"))
        {
            settings = (DimensioningSettings)Session["Dimensioning_" + MGSessionID + "_MarkingSetting"];
        }

        return settings;
    }

    /// <summary>
    /// Current dimensioning setting
    /// </summary>
    private void RetrieveDimensioningSetting()
    {
        // Copies the form into the mode's session settings in place. The numbers are parsed with
        // the current culture, the same culture FillDimensioningSettings uses to format them, and
        // text that does not parse throws FormatException.
        DimensioningSettings currSetting = GetCurrentSetting();

        if (null == currSetting)
        {
            return;
        }

        currSetting.needSnap = ckbSnap.Checked;
        currSetting.snapRatio = Double.Parse(tbSnapRatio.Text);
        currSetting.textSize = int.Parse(tbTextSize.Text);
        currSetting.textColor = listTextColor.SelectedValue;
        currSetting.lineStyle.pattern = listPattern.SelectedValue;
        currSetting.lineStyle.color = listColor.SelectedValue;
    }

    /// <summary>
    /// Get layer by name
    /// </summary>
    /// <param name="map"></param>
    /// <param name="layerName"></param>
    /// <returns></returns>
    private MgLayer GetLayerByName(MgMap map, string layerName)
    {
        MgLayer returnLayer = null;

        for (int i = 0; i < map.GetLayers().GetCount(); i++)
        {
            MgLayer tmpLayer = map.GetLayers().GetItem(i) as MgLayer;
            if (0 == String.Compare(tmpLayer.GetName(), layerName, false))
            {
                returnLayer = tmpLayer;
                break;
            }
        }

        return returnLayer;
    }

    /// <summary>
    /// For handling exceptions
    /// </summary>
    /// <param name="res"></param>
    /// <param name="commands"></param>
    private void ReleaseReader(MgPropertyCollection res, MgFeatureCommandCollection commands)
    {
        // UpdateFeatures returns one result per command in the same order, so result i belongs to
        // command i. Each insert's result holds a feature reader, which is closed here; the loop
        // stops at the first insert whose reader is null.
        if (null == res)
        {
            return;
        }
        for (int i = 0; i < res.GetCount(); ++i)
        {
            MgFeatureCommand cmd = commands.GetItem(i);
            if (cmd is MgInsertFeatures)
            {
                MgFeatureProperty prop = res.GetItem(i) as MgFeatureProperty;
                if (null != prop)
                {
                    MgFeatureReader reader = prop.GetValue();
                    if (null == reader)
                    {
                        return;
                    }
                    reader.Close();
                }
            }
        }
    }
    #endregion

    #region Events
    /// <summary>
    /// Load corresponding dimensioning setting
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    protected void listDrawlayers_SelectedIndexChange(object sender, System.EventArgs e)
    {
        // Shows the newly selected layer's settings when the layer is in the current mode's list.
        string selectLayer = listDrawlayers.SelectedItem.Text;
        if (null == selectLayer)
        {
            return;
        }

        SortedList<string, DimensionLayer> drawLayers = GetCurrentDrawLayers();
        if (drawLayers.ContainsKey(selectLayer))
        {
            FillDimensioningSettings();
        }
    }

    /// <summary>
    /// Clear all dimensions
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    protected void btnClearObjects_Click(object sender, System.EventArgs e)
    {
        // Empties the selected layer's line, helper and label layers on the map, while the layers
        // themselves, their styles and the session entry remain. In Marking mode the label name is
        // null, and no layer matches it.
        string selectLayer = listDrawlayers.SelectedValue;
        if (null == selectLayer)
        {
            return;
        }
        if (0 == selectLayer.Length)
        {
            return;
        }

        SortedList<string, DimensionLayer> drawLayers = GetCurrentDrawLayers();
        if (drawLayers.ContainsKey(selectLayer))
        {
            DimensionLayer drawLayer = drawLayers[selectLayer];

            try
            {
                InitializeWebTier();

                // Validate the MapGuide Session   
                MgUserInformation userInfo = new MgUserInformation(MGSessionID);

                MgSiteConnection siteConnection = new MgSiteConnection();
                siteConnection.Open(userInfo);

                MgResourceService resourceService = siteConnection.CreateService(MgServiceType.ResourceService) as MgResourceService;
                MgFeatureService featureService = siteConnection.CreateService(MgServiceType.FeatureService) as MgFeatureService;

                MgMap map = new MgMap();
                map.Open(resourceService, MapName);
                MgLayer lineLayer = GetLayerByName(map, drawLayer.LineLayerName);
                if (null != lineLayer)
                {
                    RemoveAllFeaturesOnDimensioningLayer(map, lineLayer, resourceService, featureService);
                }

                MgLayer assistantLayer = GetLayerByName(map, drawLayer.AssistantLayerName);
                if (null != assistantLayer)
                {
                    RemoveAllFeaturesOnDimensioningLayer(map, assistantLayer, resourceService, featureService);
                }

                MgLayer labelLayer = GetLayerByName(map, drawLayer.LabelLayerName);
                if (null != labelLayer)
                {
                    RemoveAllFeaturesOnDimensioningLayer(map, labelLayer, resourceService, featureService);
                }

                if (!this.ClientScript.IsStartupScriptRegistered("RefreshMap"))
                {
                    StringBuilder startupScript = new StringBuilder();
                    startupScript.AppendLine("<script type='text/javascript'>");
                    startupScript.AppendLine("\t RefreshMap();");
                    startupScript.AppendLine("</script>");
                    this.ClientScript.RegisterStartupScript(this.GetType(), "RefreshMap", startupScript.ToString());
                }
            }
            catch (MgException ex)
            {
                WriteMessageToCommandline(ex.GetExceptionMessage() + "\t" + ex.GetDetails());
            }
            catch (Exception ex)
            {
                WriteMessageToCommandline(ex.Message);
            }
        }
    }

    /// <summary>
    /// Remove all features from layer
    /// </summary>
    /// <param name="map"></param>
    /// <param name="layer"></param>
    /// <param name="resourceService"></param>
    /// <param name="featureService"></param>
    private void RemoveAllFeaturesOnDimensioningLayer(
                                MgMap map, 
                                MgLayer layer, 
                                MgResourceService resourceService,
                                MgFeatureService featureService)
    {
        // The filter ID >= 0 selects every feature with a non-negative ID. Each call also saves
        // the map, so clearing one drawing layer saves it up to three times.
        string className = layer.GetFeatureClassName();
        string filter = "ID>=0";
        string resourceId = layer.GetFeatureSourceId();
        MgResourceIdentifier id = new MgResourceIdentifier(resourceId);
        MgFeatureCommandCollection commands = new MgFeatureCommandCollection();
        commands.Add(new MgDeleteFeatures(className, filter.ToString()));
        if (commands.GetCount() > 0)
        {
            ReleaseReader(featureService.UpdateFeatures(id, commands, false), commands);
            layer.ForceRefresh();
            map.Save(resourceService);
        }
    }

    /// <summary>
    /// Disable Snap Ratio edditor
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    protected void ckbSnap_CheckedChanged(object sender, System.EventArgs e)
    {
        // The snap radius box can be edited only while snapping is on; the same rule applies when
        // settings are shown and when the form is unlocked.
        tbSnapRatio.Enabled = ckbSnap.Checked;
    }

    /// <summary>
    /// Create a label layer
    /// </summary>
    /// <param name="resourceService"></param>
    /// <param name="featureService"></param>
    /// <param name="map"></param>
    /// <param name="layerName"></param>
    /// <returns></returns>
    private MgLayer CreateLabelLayer(MgResourceService resourceService,
                                        MgFeatureService featureService,
                                        MgMap map,
                                        string layerName)
    {
        // Builds the DimensionLine label layer, styled by DimensioningLabel.xml. Its point
        // features carry Text, Rotation, Slope, OriginX and OriginY, the last four doubles
        // defaulting to 0.0. UpdateLabelPosition reads Slope and the origin to place a label
        // again.
        MgResourceIdentifier resID = new MgResourceIdentifier(
            "Session:" + MGSessionID + "//" + layerName + ".FeatureSource");

        // Obtain the MapGuide coordinate system
        MgCoordinateSystemFactory csFactory = new MgCoordinateSystemFactory();
        // Get map srs
        string mapSrs = GetMapSRS(map);
        MgCoordinateSystem mgCs = csFactory.Create(mapSrs);

        // Create a new feature schema. Each feature schema can have many class definitions.
        MgClassDefinition classDef = new MgClassDefinition();
        // Set the name of the class definition. For schema to be valid,
        // it must have at least one class definition.
        classDef.SetName(layerName);

        MgPropertyDefinitionCollection props = classDef.GetProperties();

        // Add ID to the class definition. ID will be used to identify each feature.
        MgDataPropertyDefinition idProp = new MgDataPropertyDefinition("ID");
        idProp.SetDataType(MgPropertyType.Int32);
        idProp.SetReadOnly(true);
        idProp.SetNullable(false);
        idProp.SetAutoGeneration(true);
        props.Add(idProp);

        // Add the text to the class definition
        MgDataPropertyDefinition textProp = new MgDataPropertyDefinition("Text");
        textProp.SetDataType(MgPropertyType.String);
        textProp.SetLength(512);
        props.Add(textProp);

        // Add the rotation to the class definition
        MgDataPropertyDefinition rotationProp = new MgDataPropertyDefinition("Rotation");
        rotationProp.SetDataType(MgPropertyType.Double);
        rotationProp.SetDefaultValue("0.0");
        props.Add(rotationProp);

        // Add the slope
        MgDataPropertyDefinition slopeProp = new MgDataPropertyDefinition("Slope");
        slopeProp.SetDataType(MgPropertyType.Double);
        slopeProp.SetDefaultValue("0.0");
        props.Add(slopeProp);

        // Add the origin x
        MgDataPropertyDefinition originXProp = new MgDataPropertyDefinition("OriginX");
        originXProp.SetDataType(MgPropertyType.Double);
        originXProp.SetDefaultValue("0.0");
        props.Add(originXProp);

        // Add the origin y
        MgDataPropertyDefinition originyProp = new MgDataPropertyDefinition("OriginY");
        originyProp.SetDataType(MgPropertyType.Double);
        originyProp.SetDefaultValue("0.0");
        props.Add(originyProp);

        // Add the geometric property to the class definition    
        MgGeometricPropertyDefinition geomProp = new MgGeometricPropertyDefinition("Location");
        geomProp.SetGeometryTypes(MgFeatureGeometricType.Point);
        geomProp.SetHasElevation(false);
        geomProp.SetHasMeasure(false);
        geomProp.SetReadOnly(false);
        geomProp.SetSpatialContextAssociation(mgCs.CsCode);
        props.Add(geomProp);

        // The ID property is an identity property.
        MgPropertyDefinitionCollection idProps = classDef.GetIdentityProperties();
        idProps.Add(idProp);
        // The Location is the elementary geometric property for the point.
        classDef.SetDefaultGeometryPropertyName("Location");

        // The schema is dynamically built at run-time and passed into the FDO mgCreateSdf
        // or mgCreateFeatureSource processor.
        MgFeatureSchema schema = new MgFeatureSchema();
        schema.SetName(layerName + "Schema");
        schema.GetClasses().Add(classDef);

        // Create the SDF
        MgCreateSdfParams create = new MgCreateSdfParams(mgCs.CsCode, mapSrs, schema);
        featureService.CreateFeatureSource(resID, create);

        // Create layer definition XML
        XmlDocument doc = new XmlDocument();

        doc.PreserveWhitespace = false;
        doc.Load(Request.ServerVariables["APPL_PHYSICAL_PATH"] + "DimensioningLabel.xml");
        XmlNode lyrDefNode = doc.GetElementsByTagName("ResourceId").Item(0);
        XmlNode lyrDefTextNode = doc.CreateTextNode(resID.ToString());
        lyrDefNode.AppendChild(lyrDefTextNode);
        XmlNode featureNameNode = doc.GetElementsByTagName("FeatureName").Item(0);
        featureNameNode.InnerText = layerName;

        //Put Layer Definition into memory stream
        MemoryStream stream = new MemoryStream();
        doc.Save(stream);

        // convert stream to string
        byte[] modLayerDef = stream.ToArray();
        Encoding encode = Encoding.UTF8;
        string resourceContent = new string(encode.GetChars(modLayerDef));
        // remove unicode
        resourceContent = resourceContent.Substring(1);
        modLayerDef = encode.GetBytes(resourceContent);

        //Put streamed layer defintion in MgByteSource...
        MgByteSource byteSource = new MgByteSource(modLayerDef, modLayerDef.Length);
        byteSource.SetMimeType(MgMimeType.Xml);

        //...in order to add the resource.
        MgResourceIdentifier mapResId = new MgResourceIdentifier(
            "Session:" + MGSessionID + "//" + layerName + ".LayerDefinition");
        resourceService.SetResource(mapResId, byteSource.GetReader(), null);
        // Create a layer from the new layer definition

        MgLayer layer = new MgLayer(mapResId, resourceService);
        layer.SetName(layerName);
        // The legend label reuses the marking text resource string; the layer is hidden from the
        // legend in any case.
        layer.SetLegendLabel(Resources.Resource.DimensioningMarkingText);
        layer.SetDisplayInLegend(false);
        layer.SetSelectable(false);

        return layer;
    }

    private MgCoordinate AdjustLabelCoordinate(MgCoordinate origin, double slope, double offset)
    {
        // Moves origin by offset map units at right angles to a line of the given slope, toward
        // positive Y for sloped and horizontal lines. Slope 0 gives (0, offset), slope 1 gives
        // about (-0.707, 0.707) times offset, and slope -1 gives about (0.707, 0.707) times
        // offset.
        double deltaX = 0.0;
        double deltaY = 0.0;
        if (double.IsNaN(slope))
        {
            deltaX = -offset;
        }
        else if (0.0 == slope)
        {
            deltaY = offset;
        }
        else
        {
            // This branch also handles the +Infinity slope used for vertical lines: -1/∞ is -0, so
            // deltaX = -offset and deltaY = 0, a shift to the left.
            double direct = 1;
            if (slope > 0.0)
            {
                direct = -1;
            }

            deltaX = direct * offset * Math.Cos(Math.Atan(-1.0 / slope));
            deltaY = direct * offset * Math.Sin(Math.Atan(-1.0 / slope));
        }

        MgGeometryFactory geometryFactory = new MgGeometryFactory();
        return geometryFactory.CreateCoordinateXY(origin.X + deltaX, origin.Y + deltaY);
    }

    private void UpdateLabelPosition(MgFeatureService featureService, MgLayer labelLayer, int textSize)
    {
        // Reads every label (filter ID >= 0) and recomputes its position from the stored slope and
        // midpoint, using half the new text size. It adds one MgUpdateFeatures per label, keyed by
        // the label's ID, and sends them all in a single UpdateFeatures call. For example, origin
        // (100,50), slope 0 and text size 4 give (100,52).
        MgGeometryFactory geometryFactory = new MgGeometryFactory();
        MgAgfReaderWriter reader = new MgAgfReaderWriter();

        // Query the drawing layer
        MgFeatureQueryOptions featureQuery = new MgFeatureQueryOptions();
        featureQuery.SetFilter("ID>=0");

        string resourceId = labelLayer.GetFeatureSourceId();
        MgResourceIdentifier id = new MgResourceIdentifier(resourceId);

        MgFeatureReader cursor = null;
        try
        {
            MgFeatureCommandCollection commands = new MgFeatureCommandCollection();
            cursor = featureService.SelectFeatures(id, labelLayer.GetFeatureClassName(), featureQuery);
            while (cursor.ReadNext())
            {
                double slope = cursor.GetDouble("Slope");
                double originX = cursor.GetDouble("OriginX");
                double originY = cursor.GetDouble("OriginY");
                // The ID is read as Int32 when the reader reports that type and as Int64
                // otherwise. It is written into the filter with the invariant culture, for example
                // ID = 7.
                int dataType = cursor.GetPropertyType("ID");

                MgCoordinate origin = geometryFactory.CreateCoordinateXY(originX, originY);
                MgCoordinate adjustedOrigin = AdjustLabelCoordinate(origin, slope, textSize / 2.0);
                MgPropertyCollection props = new MgPropertyCollection();
                MgPoint point = geometryFactory.CreatePoint(adjustedOrigin);
                props.Add(new MgGeometryProperty("Location", reader.Write(point)));
                long id_value;

                if (MgPropertyType.Int32 == dataType)
                {
                    id_value = cursor.GetInt32("ID");
                }
                else
                {
                    id_value = cursor.GetInt64("ID");
                }

                // The commands are applied in sequence
                commands.Add(new MgUpdateFeatures(labelLayer.GetFeatureClassName(),
                        props, "ID = " + id_value.ToString(System.Globalization.CultureInfo.InvariantCulture)));
            }
            // Closed and cleared before the update, so the finally block closes the cursor only
            // when an exception left it open.
            cursor.Close();
            cursor = null;

            if (commands.GetCount() > 0)
            {

                ReleaseReader(featureService.UpdateFeatures(id, commands, false), commands);

                labelLayer.ForceRefresh();
            }
        }
        finally
        {
            if (cursor != null)
            {
                cursor.Close();
            }
        }
    }

    private void MoveLayerToFirst(
        MgLayerCollection layers, MgLayer layer)
    {
        // A layer already at index 0 stays where it is; any other is removed and inserted again at
        // 0. Callers pass a layer taken from the same map's collection.
        int index = layers.IndexOf(layer);
        if (index != 0)
        {
            layers.RemoveAt(index);
            layers.Insert(0, layer);
        }
    }

    /// <summary>
    /// Runs after all event handlers. When there is no MapGuide session id, or opening a site
    /// connection reports an expired session, the buffered response content is cleared and a status
    /// message script is registered instead. Other exceptions are rethrown with their original
    /// stack.
    /// </summary>
    protected override void OnPreRender(System.EventArgs e)
    {
        try
        {
            if (string.IsNullOrEmpty(MGSessionID))
            {
                Response.ClearContent();
                this.WriteMessageToCommandline(Resources.Resource.ExecuteNotLogIn);
                return;
            }

            // Validate the MapGuide Session
            MgUserInformation userInfo = new MgUserInformation(MGSessionID);

            MgSiteConnection siteConnection = new MgSiteConnection();
            siteConnection.Open(userInfo);

            siteConnection = null;
        }
        catch (MgSessionExpiredException)
        {
            Response.ClearContent();
            this.WriteMessageToCommandline(Resources.Resource.MapGuideSessionExpired);
        }
        catch (Exception ex)
        {
            // Temporary ugly hack
            string msg = ex.Message;
            // Some failures report session expiry only in the message text of another exception
            // type; those get the same handling, and everything else is rethrown.
            if (msg.Contains("MgSessionExpiredException"))
            {
                Response.ClearContent();
                this.WriteMessageToCommandline(Resources.Resource.MapGuideSessionExpired);
                return;
            }
            else
            {
                throw;
            }
        }
    }
    #endregion
}
