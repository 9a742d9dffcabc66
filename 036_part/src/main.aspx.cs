/*
 * Builds the main workspace page for a client already stored in session. It reads the project from
 * the query string and completes application logon if needed. It then reuses or creates a MapGuide
 * session id, settles the map agent URL and looks up the workspace's layout resource. Based on the
 * layout's suffix, it writes a frameset whose visible middle frame hosts either the basic viewer
 * or the Fusion wrapper. Values the frames rely on are stored on the client as shared values
 * first. Each handled failure writes a message with a login link and abandons the session.
 */
using System;
using System.Web;
using Renritor;
using Renritor.Config;
using Renritor.Web;
using Renritor.Web.App;
using OSGeo.MapGuide;
using System.Text.RegularExpressions;
using Renritor.Forms;
using System.Collections.Specialized;
using Renritor.Web.App.URLInvoking;

//Assistant for client logon ,handle webviewer type issue
public partial class Main : BasePage
{
    /// <summary>
    /// Typed view of the request's profile, cast from Context.Profile on every access.
    /// </summary>
    protected System.Web.Profile.DefaultProfile Profile
    {
        get { return (System.Web.Profile.DefaultProfile)Context.Profile; }
    }

    /// <summary>
    /// Typed view of the running application instance, cast from Context.ApplicationInstance.
    /// </summary>
    protected ASP.global_asax ApplicationInstance
    {
        get { return (ASP.global_asax)Context.ApplicationInstance; }
    } 
	protected void Page_Load(object sender, EventArgs e)
    {
        // Asks browsers not to cache, so a revisit reruns the logon and layout checks instead of
        // replaying a frameset that holds an old session id.
        Response.CacheControl = "no-cache";
        Client client;
        WorkspaceInfoGetter workspaceInfoGetter = null;
        string webLayout = "";
        string sessionId = "";
        string mapInterface = "";
        string project = "";
        WebViewerType webViewerType;
        try
        {
            // Appending "" turns a missing Project parameter into an empty string, so the title
            // and WorkspaceName never receive null.
            project = Request.QueryString["Project"] + "";
            // Null when the session entry is absent; a null then formats as empty text in the
            // viewer frame URL.
            mapInterface = Session["TBMAPINTERFACE"] as string;
            //verify session
            client = (Client)Session["TBWeb"];

            // The opening tags are written before any check, so error messages and framesets land
            // in one document, closed by the final write after the try/catch.
            Response.Write("<html>");
            Response.Write("<head>");
            // The project comes straight from the query string, so it is HTML-encoded before going
            // into the title.
            Response.Write(string.Format("<title>{0} -{1}: {2} </title>",ProductInfo.WebProductName, Resources.Resource.MainWorkspace, HttpUtility.HtmlEncode(project)));
            Response.Write("</head>");
            if (client != null)
            {
                bool loginSucc = true;
                client.Begin(this);

                //Show message and end session if application logon failed  
                if (!client.IsApplicationLoggedIn)
                {
                    // Logon is attempted only when the client is not logged in yet; a false result
                    // leads to the client's ErrorText being shown.
                    loginSucc = client.ApplicationLogin(this);
                }
                if (!loginSucc)
                {
                    ShowMsgAndKillSession(client.ErrorText);
                }
                else
                {
                    // Service parameters waiting in session are wrapped in a URLInvokingAssistant
                    // once; clearing the key afterwards keeps a page reload from building a second
                    // one.
                    NameValueCollection startParams = Session[URLInvokingConstant.SESSION_SERVICE_PARAMETERS] as NameValueCollection;
                    if (startParams != null)
                    {
                        URLInvokingAssistant inst = client.CreateInstance(typeof(URLInvokingAssistant)) as URLInvokingAssistant;
                        inst.Parameters = startParams;

                        Session[URLInvokingConstant.SESSION_SERVICE_PARAMETERS] = null;
                        Session[URLInvokingConstant.SESSION_SERVICE] = inst;
                    }

                    Site site = client.CreateInstance(typeof(Site)) as Site;
                    // An id already shared on the client is reused; only when it is empty does
                    // site.Create build one from webconfig.ini, one folder above the application's
                    // physical path.
                    sessionId = client.GetSharedValue("MgSessionId");
                    if (string.IsNullOrEmpty(sessionId))
                    {
                        sessionId = site.Create(Request.ServerVariables["APPL_PHYSICAL_PATH"] + "..\\webconfig.ini");
                    }
                    // A result containing "ErrorMessage" is written to the page as it stands, and
                    // no frameset follows.
                    if (sessionId.Contains("ErrorMessage"))
                    {
                        Response.Write(sessionId);
                        site.Dispose();
                    }
                    else
                    {
                        client.SetSharedValue("MgSessionId", sessionId);
                        // The map agent URL is set only once per client, and a MAPAGENT session
                        // value takes precedence over deriving it.
                        if (string.IsNullOrEmpty(client.GetSharedValue("MapAgentUrl")))
                        {
                            string mapAgent = Session["MAPAGENT"] as string;
                            if (!string.IsNullOrEmpty(mapAgent))
                            {
                                client.SetSharedValue("MapAgentUrl", mapAgent);
                            }
                            else
                            {
                                string url = Request.Url.AbsoluteUri;
                                int index = url.IndexOf("main", StringComparison.InvariantCultureIgnoreCase);
                                if (index != -1)
                                {
                                    url = url.Substring(0, index) + "../mapagent/mapagent.fcgi";
                                    client.SetSharedValue("MapAgentUrl", url);
                                }
                            }
                        }

                        // The finally disposes the site and getter and calls client.Finish whether
                        // the workspace checks succeed, show a message or throw.
                        try
                        {
                        workspaceInfoGetter = client.CreateInstance(typeof(WorkspaceInfoGetter)) as WorkspaceInfoGetter;               
                        workspaceInfoGetter.WorkspaceName = project;

                        //verify the workspace configured in webconfig.xml
                        if (string.IsNullOrEmpty(workspaceInfoGetter.InitErrors()))
                        {
                            // TBWorkspace is recorded only after the workspace has passed
                            // validation.
                            client.SetSharedValue("TBWorkspace", project);
                            webLayout = workspaceInfoGetter.WebLayout();
                            //verify the resource stored in the repository
                            if (site.IsResourceExist(sessionId, webLayout))
                            {
                                webViewerType = workspaceInfoGetter.WebViewer;
                                client.WebViewerType = workspaceInfoGetter.WebViewer;
                                client.SetSharedValue("MgWebLayout", webLayout);
                                client.SetSharedValue("MgLocale", Resources.Resource.MapGuideLocale); 
                                //Display the webviewr
                                if (Regex.IsMatch(webLayout, "weblayout$", RegexOptions.IgnoreCase))
                                {

                                    // The enum's integer value goes out as DwfMode, and
                                    // WebViewerDWF alone selects the mapviewerdwf folder over
                                    // mapviewerajax.
                                    int iWebViewerType = (int)webViewerType;

                                    // rows='0,*,0' gives the title and script frames zero height,
                                    // so only the viewer frame is visible.
                                    Response.Write("<frameset rows='0,*,0' frameborder='NO' border='0' framespacing='0'>");
                                    Response.Write("\n");
                                    Response.Write("<frame src='title.aspx?AppName=Renritor Web' name='TitleFrame' scrolling='NO' noresize>");
                                    Response.Write("\n");
                                    string mapViewerPage = iWebViewerType == (int)WebViewerType.WebViewerDWF ? "mapviewerdwf" : "mapviewerajax";
                                    string frame = string.Format("<frame src='{0}/{1}/renritor.aspx?LOCALE={2}&SESSION={3}&WEBLAYOUT={4}&MapInterface={5}&DwfMode={6}' name='ViewerFrame'>", System.Web.Configuration.WebConfigurationManager.AppSettings["MapGuide_WebApp_Root"], mapViewerPage, Resources.Resource.MapGuideLocale, sessionId, webLayout, mapInterface, iWebViewerType);
                                    Response.Write(frame);
                                    Response.Write("\n");
                                    Response.Write("<frame src='LoadTBWebJS.aspx?AppName=LoadTBWebJS' name='LoadTBWebJSFrame' scrolling='NO' noresize>");
                                    Response.Write("\n");
                                    Response.Write("</frameset>");
                                    Response.Write("\n");
                                }
                                else if (Regex.IsMatch(webLayout, "applicationdefinition$", RegexOptions.IgnoreCase))
                                {
                                    Response.Write("<frameset rows='0,*,0' frameborder='NO' border='0' framespacing='0'>");
                                    Response.Write("\n");
                                    Response.Write("<frame src='title.aspx?AppName=Renritor Web' name='TitleFrame' scrolling='NO'noresize>");
                                    Response.Write("\n");
                                    // The Fusion template path comes from the site for this layout
                                    // and session. The layout id is URL-encoded as the
                                    // ApplicationDefinition value, and the whole Fusion URL is
                                    // then passed as FUSIONURL.
                                    string weblayoutpath = site.GetFelexibleLayoutWebAddress(webLayout, sessionId);
                                    string fusionurl = string.Format("{0}/{1}?ApplicationDefinition={2}", System.Web.Configuration.WebConfigurationManager.AppSettings["MapGuide_WebApp_Root"], weblayoutpath, HttpUtility.UrlEncode(webLayout));
                                    string frame = string.Format("<frame src='renritorfusion.aspx?LOCALE={0}&SESSION={1}&FUSIONURL={2}&MapInterface={3}' name='ViewerFrame'>", Resources.Resource.MapGuideLocale, sessionId, fusionurl, mapInterface);
                                    Response.Write(frame);
                                    Response.Write("\n");
                                    Response.Write("<frame src='LoadTBWebJS.aspx?AppName=LoadTBWebJS' name='LoadTBWebJSFrame' scrolling='NO' noresize>");
                                    Response.Write("\n");
                                    Response.Write("</frameset>");
                                    Response.Write("\n");
                                }
                                else
                                {
                                    // Both an unknown suffix and a missing resource produce the
                                    // same message naming the layout.
                                    string msg = string.Format(Resources.Resource.MainUnrecognizedWebLayout, webLayout);
                                    ShowMsgAndKillSession(msg);
                                }

                            }
                            else
                            {
                                string msg = string.Format(Resources.Resource.MainUnrecognizedWebLayout, webLayout);
                                ShowMsgAndKillSession(msg);
                            }
                        }
                        else
                        {
                            ShowMsgAndKillSession(workspaceInfoGetter.InitErrors());
                        }

                        }
                        finally
                        {
                        site.Dispose();
                        if (workspaceInfoGetter != null) workspaceInfoGetter.Dispose();
                        client.Finish(this);
                        }
                    }
                }
            }
            else
            {
                // A missing TBWeb session entry ends here, with the abandoned-session message.
                ShowMsgAndKillSession(Resources.Resource.MainSessionHasAbandoned);               
            }
            
           
         }
        catch (System.IO.FileNotFoundException ex)
        {
            // A missing file shows its exception message directly.
            ShowMsgAndKillSession(ex.Message);            
        }
        catch(Exception ex)
        {
            // Other exceptions are checked against each MapGuide exception type in turn; a type
            // with no match is rethrown, and the closing html tag is then never written.
            if (Utility.JudgeExceptionType(ex, typeof(MgConnectionFailedException))) 
            {
                ShowMsgAndKillSession(Resources.Resource.MainFailedToConnectToMG);
            }
            else if (Utility.JudgeExceptionType(ex, typeof(MgInvalidPasswordException)))
            {
                ShowMsgAndKillSession(Resources.Resource.MainInvalidPwd);
            }
            else if (Utility.JudgeExceptionType(ex, typeof(MgAuthenticationFailedException)) || Utility.JudgeExceptionType(ex, typeof(MgUserNotFoundException)))
            {
                // The two line breaks are inserted into the resource message as a format argument.
                ShowMsgAndKillSession(string.Format(Resources.Resource.MgAuthenticationFailed,"</br></br>"));
            }
            else
            {
                throw ex;
            }
        }
		
		// Closes the document on every path that does not rethrow.
		Response.Write("</html>"); 
       
    }
    /// <summary>
    /// Writes the message and a link to Login.aspx, then abandons the session, so the next request
    /// no longer finds the TBWeb client.
    /// </summary>
    private void ShowMsgAndKillSession(string msg)
    {
        Response.Write(string.Format("<p>{0}</p>",msg));
        Response.Write(string.Format("</br><p> {0} <a href =\"Login.aspx\" >{1}</a></p>", Resources.Resource.MainReturnTo, Resources.Resource.MainTBWebLoginPage));
        Session.Abandon();
    }
}
