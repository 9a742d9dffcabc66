using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using Renritor.Web.App;
using Renritor.Web.App.MapSwitch;
using Renritor.Forms;
using Renritor.Genuine;

/// <summary>
/// Redlining frame which is not a real map.
/// Publish to display the red lining map
/// </summary>
public class Redlining : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState {

    // html for frame
	private const string FRAME_HTML = "<html xmlns =\"http://www.w3.org/1999/xhtml\">\r\n"+
			"<frameset cols=\"*\">\r\n"+
		    "<frame src=\"RedliningInner.aspx\" width=\"100%\" height=\"100%\"/>\r\n"+
		    "</frameset>\r\n"+
		    "</html>";

	/// <summary>
	/// Handles the Load event of the Page control.
	/// </summary>
	/// <param name="sender">The source of the event.</param>
	/// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
	protected void Page_Load(object sender, EventArgs e) {
		// Without a client in the session the user is not logged in, so no frame is written.
		Client client = (Client)Session["TBWeb"];
		if (client == null) {
			Response.Write(Resources.Resource.ExecuteNotLogIn);
			return;
		}
		if(client.WebViewerType == WebViewerType.Fusion){
			string strSession = Request["SESSION"];
			string strMapName = Request["MAPNAME"];
			strMapName = Server.UrlDecode(strMapName);
			// The map switch only happens when both SESSION and MAPNAME are given; otherwise the
			// current map name is kept.
			if (!string.IsNullOrEmpty(strSession) && !string.IsNullOrEmpty(strMapName)){
				if(!client.ValidateMGSession(strSession)){
					Response.Write(Resources.Resource.ExecuteNotLogIn);
					return;
				}
			    // The map definition is switched before the map name is stored on the client.
			    MapSwitchUtil.SetFusionMapNameForMapDefinition(strMapName, (MapInfo[])Session["TB_SESSION_MAPS"], client);
				client.SetMapName(strMapName);
			}
		}

        WorkspaceOpener opener = client.CreateInstance(typeof(WorkspaceOpener)) as WorkspaceOpener;
        if (opener == null) {
            return;
        }
        // wait for the workspace ready
        if (!opener.IsWorkspaceReady) {
            // Only start opening when nothing is in progress, so repeated loads during the wait do
            // not open the workspace again.
            if (opener.Status == WorkspaceOpenStatus.NoWorkspace) {
                opener.OpenWorkspace(client.GetSharedValue("TBWorkspace"));
            }
            // show the wait page
            Response.Write(opener.GetWaitPageHTML(Request.Path.Replace("Redlining", "WorkspaceOpenStatus"), Request.RawUrl));
            return;
        }

        Response.Write(FRAME_HTML);
	}
}
