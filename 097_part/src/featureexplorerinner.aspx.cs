/*
 * Page load for the inner feature explorer: it requires a client in session and, for Fusion
 * viewers, takes the session id and map name from the referring URL's query string, validates that
 * session and switches the client's map before running the client's navigation.
 */
using System;
using System.Text.RegularExpressions;
using Renritor.Forms;
using Renritor.Management.Web;
using Renritor.Web.App;
using Renritor.Web.App.MapSwitch;

public partial class FeatureExplorerInner : BasePage
{
    protected void Page_Load(object sender, EventArgs e)
    {
        Client _client = (Client)Session["TBWeb"];
        if (_client == null)
        {
            Response.Write(Resources.Resource.ExecuteNotLogIn);
            return;
        }

        if (_client.WebViewerType == WebViewerType.Fusion)
        {
            //初始化session、地图
            string kv1 = @"(?<=&SESSION=).+(?=&MAP)";
            // Both patterns are greedy, so "?a=1&SESSION=abc&MAPNAME=Road%20Map&seq=5" yields
            // "abc" and "Road%20Map", decoded below to "Road Map".
            string kv2 = @"(?<=&MAPNAME=).+(?=&seq)";
            string _referQueryString = Request.UrlReferrer != null ? Request.UrlReferrer.Query : "";

            Regex reg1 = new Regex(kv1);
            MatchCollection res1 = reg1.Matches(_referQueryString);
            string _sessionId = res1.Count > 0 ? res1[0].Value : "";

            Regex reg2 = new Regex(kv2);
            MatchCollection res2 = reg2.Matches(_referQueryString);
            string _provideMapName = res2.Count > 0 ? res2[0].Value : "";
            _provideMapName = Server.UrlDecode(_provideMapName);

            // If either value is missing, the map stays unchanged and execution continues.
            if (!String.IsNullOrEmpty(_sessionId) && !String.IsNullOrEmpty(_provideMapName))
            {
                if (!_client.ValidateMGSession(_sessionId))
                {
                    Response.Write(Resources.Resource.ExecuteNotLogIn);
                    return;
                }

                MapSwitchUtil.SetFusionMapNameForMapDefinition(_provideMapName, (MapInfo[])this.Session["TB_SESSION_MAPS"], _client);
                _client.SetMapName(_provideMapName);
            }
        }

        // These session values are set on every path that reaches the client's execution.
        Session["Target"] = "Main";
        Session["ExclusiveDocumentFlyInFullName"] = typeof(OnlineFlyIn).FullName;
        _client.Execute(this);//导航树页面导航
    }
}
