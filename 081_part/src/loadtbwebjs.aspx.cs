using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Text.RegularExpressions;
using System.Web.SessionState;


/// <summary>
/// Page needs session state because the viewer choice comes from the Renritor client stored in
/// Session["TBWeb"].
/// </summary>
public class LoadTBWebJS : Page, IRequiresSessionState
{
    protected HtmlInputHidden IsAJAXViewer;
    protected HtmlForm form1;

    protected void Page_Load(object sender, EventArgs e)
    {
        Renritor.Web.App.Client tbClient = (Renritor.Web.App.Client)Session["TBWeb"];
        if (tbClient == null)
        {
            ShowMsgAndKillSession(string.Empty);
            return;
        }
        string layout = tbClient.GetSharedValue("MgWebLayout");
        // we decide based on the Web Layout properties
        // if it is Ajax or OpenLayers based we load different scripts
        if (Regex.IsMatch(layout, "weblayout$", RegexOptions.IgnoreCase))   // Ajax viewer
        {
            IsAJAXViewer.Value = "true";
        }
        else if (Regex.IsMatch(layout, "applicationdefinition$", RegexOptions.IgnoreCase))   // OpenLayers viewer
        {
            IsAJAXViewer.Value = "false";
        }
        else
        {
            string msg = string.Format(Resources.Resource.MainUnrecognizedWebLayout, layout);
            // An unrecognized layout leaves IsAJAXViewer unset and ends the session, so the user
            // must log in again.
            ShowMsgAndKillSession(msg);
        }

    }
    void ShowMsgAndKillSession(string msg)
    {
        Response.Write(string.Format("<p>{0}</p>", msg));
        Response.Write(string.Format("</br><p> {0} <a href =\"Login.aspx\" >{1}</a></p>", Resources.Resource.MainReturnTo, Resources.Resource.MainTBWebLoginPage));
        Session.Abandon();
    }
}
