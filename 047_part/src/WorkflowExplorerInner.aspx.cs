/*
 * Loads the workflow explorer page for the client stored in session under "TBWeb", doing nothing
 * without one. For the Html5 viewer type it reads a session and map name from the referrer's
 * query, validating the session before applying the map. It then sets two session keys and hands
 * the page to the client's Execute.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using Renritor.Web;
using Renritor.Web.App;
using Renritor.Forms;
using System.Text.RegularExpressions;
using Renritor.Workflows;

public partial class WorkflowExplorerInner : BasePage {

    protected void Page_Load(object sender, EventArgs e)
    {
        Client client = (Client)Session["TBWeb"];
        if (client == null)
            return;
        if (client.WebViewerType == WebViewerType.GeosynHtml5)
        {
            // Lookarounds keep only the text between "&SESSION=" and "&MAP". For example,
            // "?x=1&SESSION=abc&MAPNAME=m&seq=2" yields "abc".
            string sessionregex = @"(?<=&SESSION=).+(?=&MAP)";
            string mapregex = @"(?<=&MAPNAME=).+(?=&seq)";
            MatchCollection mc;
            string strUrlRef = Request.UrlReferrer != null ? Request.UrlReferrer.Query : "";
            Regex r = new Regex(sessionregex);
            mc = r.Matches(strUrlRef);
            string strsession = mc.Count > 0 ? mc[0].Value : "";
            r = new Regex(mapregex);
            mc = r.Matches(strUrlRef);
            string strmapname = mc.Count > 0 ? mc[0].Value : "";
            strmapname = Server.UrlDecode(strmapname);
            // If either value is missing, map setup is skipped and execution continues.
            if (!string.IsNullOrEmpty(strsession) && !string.IsNullOrEmpty(strmapname))
            {
                // On failure, the page writes a not-logged-in message and returns before Execute
                // runs.
                if (!client.ValidateMGSession(strsession)) {
                    Response.Write(Resources.Resource.ExecuteNotLogIn);
                    return;
                }
                client.SetMapName(strmapname);
            }
        }
        this.Session["Target"] = "Main";
        this.Session["ExclusiveDocumentFlyInFullName"] = typeof(WorkflowExplorerWebFlyIn).FullName;
        client.Execute(this);
    }
}
