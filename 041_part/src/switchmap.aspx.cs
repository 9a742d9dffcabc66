/*
 * Serves the map list and map switching for the current session, writing its answers as text a
 * script can evaluate. A Client must already be stored in session. The map list is loaded once
 * through MapInfoGetter and cached in session. With ACTION set to SWITCHMAP, it finds the map
 * whose web display model ID matches DISPLAYMODELMAP, previews the switch, marks that map as the
 * default, stores it in the client's shared values and writes its JSON with the new boundary. Any
 * other request writes a JSON array of all maps.
 */
#define DEBUG
#pragma warning disable 1591

using System;
using System.Text;
using OSGeo.MapGuide;
using Renritor.Web.App;
using Renritor.Web.App.MapSwitch;

/// <summary>
///SwitchMap 的可编程类。
///</summary>
public class SwitchMap : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState {

    private const string ACTION = "ACTION";
    private const string SWITCHMAP = "SWITCHMAP";
    private const string DISPLAYMODELMAP = "DISPLAYMODELMAP";
    private const string TB_SESSION_MAPS = "TB_SESSION_MAPS";
    private const string SHARED_VALUE_MG_DISPLAY_MODEL_MAP = "MgDisplayModelMap";
    private const string SHARED_VALUE_MG_MAP_DEFINITION = "MgMapDefinition";
    private const string SHARED_VALUE_MG_MAP_NAME = "MgMapName";
    private const string SHARED_VALUE_MG_SESSION_ID = "MgSessionId";
    private const string TB_WEB_APP = "TBWeb";

    private static readonly log4net.ILog logger = log4net.LogManager.GetLogger(typeof(SwitchMap));

    protected System.Web.Profile.DefaultProfile Profile {
        get {
            return ((System.Web.Profile.DefaultProfile)(this.Context.Profile));
        }
    }

    protected ASP.global_asax ApplicationInstance {
        get {
            return ((ASP.global_asax)(this.Context.ApplicationInstance));
        }
    }

    protected void Page_Load(object sender, EventArgs e) {
        Response.CacheControl = "no-cache";
        Client client = Session[TB_WEB_APP] as Client;
        // This check runs outside both try blocks, so a missing client raises an exception instead
        // of writing the alert text.
        if (client == null) {
            throw new ArgumentException(Resources.Resource.MainSessionHasAbandoned);
        }

        // Concatenating with an empty string turns a missing ACTION into "", so an absent or
        // different value takes the listing branch.
        if (SWITCHMAP.Equals(string.Concat(Request[ACTION], ""))) {
            try {
                MapInfo[] maps = (MapInfo[])Session[TB_SESSION_MAPS];
                // The list is built once per session and reused, so changes to IsDefault on its
                // entries stay in session for later requests.
                if (maps == null) {
                    maps = ((MapInfoGetter)client.CreateInstance(typeof(MapInfoGetter))).MapInfos(Resources.Resource.MapGuideLocale);
                    Session[TB_SESSION_MAPS] = maps;
                }

                MapInfo selectedMap = null;
                foreach (MapInfo map in maps) {
                    if (MapSwitchUtil.GetWebDisplayModelID(map) == Request[DISPLAYMODELMAP]) {
                        selectedMap = map;
                        break;
                    }
                }
                // When no map matches, a quoted message is written and no map or shared value is
                // changed.
                if (selectedMap == null) {
                    Response.Write(string.Format("'{0}'", Resources.Resource.Exception_NoDisplayModelMap));
                    return;
                }

                PreviewSwitchResult previewResult = ((MapInfoGetter)client.CreateInstance(typeof(MapInfoGetter))).PreviewSwitch(selectedMap.MapName);
                if (previewResult.HasError) {
                    // Quotes and line breaks are escaped so the message stays inside a
                    // single-quoted script string.
                    Response.Write(string.Format("'{0}'", previewResult.ErrorMessage.Replace("'", "\\'")).Replace("\n", "\\n").Replace("\r", "\\r"));
                    return;
                }

                // The preview is checked before any flag is changed, so a failed preview leaves
                // the defaults as they were. Maps are compared by reference, so only the selected
                // entry ends up with IsDefault true.
                foreach (MapInfo map in maps) {
                    if (map != selectedMap) {
                        map.IsDefault = false;
                    } else {
                        map.IsDefault = true;
                        client.SetSharedValue(SHARED_VALUE_MG_DISPLAY_MODEL_MAP, MapSwitchUtil.GetWebDisplayModelID(map));
                        // For Fusion, the map name comes from the name part of the resource
                        // identifier. Other viewers store the definition and the map name
                        // directly.
                        if (client.WebViewerType == Renritor.Forms.WebViewerType.Fusion) {
                            MgResourceIdentifier resourceId = new MgResourceIdentifier(map.MapDef);
                            MapSwitchUtil.ChangeMapNameForMapDefinition(map.MapDef, resourceId.GetName(), maps, client);
                            resourceId.Dispose();
                        } else {
                            client.SetSharedValue(SHARED_VALUE_MG_MAP_DEFINITION, map.MapDef);
                            client.SetSharedValue(SHARED_VALUE_MG_MAP_NAME, map.MapName);
                        }
                        // A null session ID becomes "" here, as it does with ?? in the listing
                        // branch.
                        string sessionId = string.Concat(client.GetSharedValue(SHARED_VALUE_MG_SESSION_ID), "");
                        Response.Write(MapSwitchUtil.GetMapInfoJSONWithBoundary(map, sessionId, Resources.Resource.MapGuideLocale, previewResult.NewBoundary));
                    }
                }
            } catch (Exception ex) {
                logger.Error("Error in switching map:", ex);
                // Backslashes are escaped first, so the backslashes added by the later
                // replacements are not doubled. The client receives an empty array followed by an
                // alert call.
                Response.Write(string.Format("[];alert('{0}')", ex.Message.Replace("\\", "\\\\").Replace("'", "\\'").Replace("\n", "\\n").Replace("\r", "\\r")));
            }
        } else {
            try {
                MapInfo[] maps = (MapInfo[])Session[TB_SESSION_MAPS];
                if (maps == null) {
                    maps = ((MapInfoGetter)client.CreateInstance(typeof(MapInfoGetter))).MapInfos(Resources.Resource.MapGuideLocale);
                    Session[TB_SESSION_MAPS] = maps;
                }

                string sessionId = client.GetSharedValue(SHARED_VALUE_MG_SESSION_ID) ?? string.Empty;
                StringBuilder json = new StringBuilder();
                foreach (MapInfo map in maps) {
                    // Each entry is prefixed with a comma, and the first one is dropped below. For
                    // example, maps A and B give ",A,B", which becomes "[A,B]", and no maps give
                    // "[]".
                    json.Append(',').Append(MapSwitchUtil.GetMapInfoJSON(map, sessionId, Resources.Resource.MapGuideLocale));
                }
                string list = json.ToString();
                Response.Write(string.Format("[{0}]", string.IsNullOrEmpty(list) ? string.Empty : list.Substring(1)));
            } catch (Exception ex) {
                logger.Error("Error in getting map information:", ex);
                Response.Write(string.Format("[];alert('{0}')", ex.Message.Replace("\\", "\\\\").Replace("'", "\\'").Replace("\n", "\\n").Replace("\r", "\\r")));
            }
        }
    }
}

#pragma warning restore 1591
