/*
 * Handles requests that carry login, logout or task parameters in the URL, answering with plain
 * text, small HTML/JavaScript pages, a redirect or an XML error report. Page_Load reads the
 * request parameters and the session's Client and URLInvokingAssistant, then branches: a
 * WAITFORMAP poll, a logout that writes a script and abandons the session, or a login path. On the
 * login path, missing credentials and workspace are filled from the existing client. If they
 * differ from that client's session, or login or same-page is forced, the client is logged out.
 * Then the request is either redirected to the login page with parameters saved in session, or the
 * assistant's task runs between client.Begin and client.Finish. Any exception is written back as
 * an XML document by ProcessException.
 */
#region # using *.*

using System;
using System.Collections.Specialized;
using System.Text;
using System.Web.Profile;
using Renritor.Data.Provider;
using Renritor.Data.Util;
using Renritor.Web;
using Renritor.Web.App;
using Renritor.Web.App.URLInvoking;

#endregion

/// <summary>
/// 由于在URL传递参数登录时涉及到页面刷新问题，为了文件地址安全，采用此方式
/// URL传递参数登录使用此文件
/// </summary>
public partial class UrlAction : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState
{
    #region # Constants

    /// <summary>
    /// Compared case-insensitively with the same-page parameter, so "TRUE" or "True" also forces a
    /// fresh login.
    /// </summary>
    private const string TRUE_BOOLEAN_STRING = "true";
    private const string TB_WEB_APP = "TBWeb";
    private const string LOGIN_PAGE_URL = "Login.aspx";
    /// <summary>
    /// Shared-value key read both to fill a missing workspace parameter and to compare the
    /// workspace in ValidateLoginSession.
    /// </summary>
    private const string SHARED_VALUE_WORKSPACE = "TBWorkspace";                //workspace location
    /// <summary>
    /// if the parameter includes action=login, use the parameters to login
    /// </summary>
    private const string ACTION_LOGIN = "LOGIN";

    /// <summary>
    /// if the parameter includes action=logout, clear all the session
    /// </summary>
    private const string ACTION_LOGOUT = "LOGOUT";
    #region ATTENDED_JAVASCRIPT constants

    /// <summary>
    /// Script appended after client.Finish output: when its XHR returns 200, the response text is
    /// run with eval and a top-level window closes itself; on an exception, the text is posted to
    /// ErrorLog.aspx with a time value in the query and the error is alerted.
    /// </summary>
    private const string ATTENDED_JAVASCRIPT =
        @"
        <script type='text/javascript'>
        <!--
            request.onreadystatechange = function ()
            {
                if(request.readyState==4 && request.status == 200)
                {
                    var responseText=request.responseText;
                    try{
                        eval(responseText);
                        if(top == self){
                            window.open('','_self');
                            window.close();
                        }
                    }
                    catch(e)
                    {
                        var baseURL=(typeof(Fusion)!='undefined' && Fusion!=null)?Fusion.getFusionURL() : '';
                        request.open('Post',baseURL +'../appext/ErrorLog.aspx?Time='+actualDate.getTime());
                        request.send(responseText);
                        alert(e);
                    }
                }
            }
        //-->
        </script>
    ";

    #endregion

    #region LOGOUT_OTHER_WINDOW_FORMAT constants

    /// <summary>
    /// LOGOUT_OTHER_WINDOW_FORMAT includes {0} and {1}
    /// </summary>
    private const string LOGOUT_OTHER_WINDOW_FORMAT =
        @"
        <html>
            <body>
                <script type='text/javascript'>
                <!--
                    var MainWindow=window.open('','Main{0}');
                    MainWindow.location = '{1}';
                    if(top == self){{
                        window.open('','_self');
                        window.close();
                    }}
                //-->
                </script>
            </body>
        </html>
    ";

    #endregion

    #region LOGOUT_SELF_WINDOW_FORMAT constants

    /// <summary>
    /// LOGOUT_SELF_WINDOW_FORMAT includes {0}
    /// </summary>
    private const string LOGOUT_SELF_WINDOW_FORMAT =
        @"
        <html>
            <body>
                <script type='text/javascript'>
                <!--
                    window.location = '{0}';
                //-->
                </script>
            </body>
        </html>
    ";

    #endregion

    /// <summary>
    /// Unlike LOGIN and LOGOUT, this value is matched with ==, so the case must be exact.
    /// </summary>
    private const string WAIT_FOR_MAP = "WAITFORMAP";

    #endregion

    /// <summary>
    /// Gets the application instance of the web client.
    /// </summary>
    /// <value>The application instance.</value>
    protected ASP.global_asax ApplicationInstance
    {
        get
        {
            return ((ASP.global_asax)(Context.ApplicationInstance));
        }
    }

    /// <summary>
    /// Gets the profile which is chosed dynamically by asp.net.
    /// </summary>
    /// <value>The profile.</value>
    protected DefaultProfile Profile
    {
        get
        {
            return (DefaultProfile)Context.Profile;
        }
    }

    protected void Page_Load(object sender, EventArgs e)
    {
        // Disabling caching makes each poll, login or logout request reach the server instead of
        // reusing an earlier response.
        Response.CacheControl = "no-cache";

        NameValueCollection urlParameters = Utility.GetParameterFromRequest(Request);
        // The session assistant is used only by the WAITFORMAP branch; the task branch creates a
        // new one.
        URLInvokingAssistant assistant = Session[URLInvokingConstant.SESSION_SERVICE] as URLInvokingAssistant;

        #region Check if wait for ready

        string action = urlParameters[URLInvokingConstant.ACTION];
        if (WAIT_FOR_MAP == action)
        {
            //都没有，说明登录中，或已登出
            if (null == assistant)
            {
                // With no assistant in session there is nothing to wait for, so the poll reports
                // success right away.
                Response.Write("Success");
                return;
            }
            Response.Write(assistant.WaitForMapReady());
            return;
        }
        #endregion

        string sysUser = urlParameters[URLInvokingConstant.TBSYS_USER];
        string sysPwd = urlParameters[URLInvokingConstant.TBSYS_PWD];
        string tbUser = urlParameters[URLInvokingConstant.TB_USER];
        string tbPwd = urlParameters[URLInvokingConstant.TB_PWD];
        string orclService = urlParameters[URLInvokingConstant.ORCL_SERVICE];
        string workspace = urlParameters[URLInvokingConstant.WORKSPACE];
        // Reads the same parameter as action; this copy drives the logout and login checks.
        string action1 = urlParameters[URLInvokingConstant.ACTION];
        string samePage = urlParameters[URLInvokingConstant.SAME_PAGE];

        Client client = Session[TB_WEB_APP] as Client;

        #region process

        try
        {
            // Calling Equals on the constant means a null or absent action simply fails the test.
            if (ACTION_LOGOUT.Equals(action1, StringComparison.InvariantCultureIgnoreCase))
            {
                if (null != client)
                {
                    // The page is written before LogOut so client.Sid is still read from the live
                    // client; the script targets the window named "Main" plus that Sid and sends
                    // it to the login page.
                    Response.Write(string.Format(LOGOUT_OTHER_WINDOW_FORMAT, client.Sid, LOGIN_PAGE_URL));
                }
                else
                {
                    Response.Write(string.Format(LOGOUT_SELF_WINDOW_FORMAT, LOGIN_PAGE_URL));
                }
                if (null != client)
                {
                    client.LogOut(ApplicationInstance);
                }

                // Abandoning the session ends it, so the next request starts with neither Client
                // nor assistant.
                Session.Abandon();
                return;
            }

            // Recorded in session only on the redirect path, to tell the login page that this
            // request tore down an earlier session.
            bool blockLogout = false;
            if (null != client)
            {
                Renritor.Data.Provider.ConnectionIdentifier.Oracle connection = client.ConnectionIdentifier as Renritor.Data.Provider.ConnectionIdentifier.Oracle;

                //如果isAdmin或者应用程序以管理员身份登录且登录ws=登陆账户名的TB用户，可以不写在url中，
                if (string.IsNullOrEmpty(sysUser)
                    && string.IsNullOrEmpty(sysPwd)
                    && string.IsNullOrEmpty(orclService)
                    && null != connection)
                {
                    // Filled only when all three Oracle values are absent and the client holds an
                    // Oracle connection; supplying any one of them leaves the others empty.
                    sysUser = connection.UserName;
                    sysPwd = connection.Password;
                    orclService = connection.ServiceName;
                }

                if (string.IsNullOrEmpty(tbUser) && string.IsNullOrEmpty(tbPwd))
                {
                    // Both the TB user and password must be absent; giving only one leaves the
                    // other empty, which then fails validation below.
                    tbUser = client.Username;
                    tbPwd = client.Password;
                }

                if (string.IsNullOrEmpty(workspace))
                {
                    workspace = client.GetSharedValue(SHARED_VALUE_WORKSPACE);
                }

                // Any difference from the current session, such as a URL naming another TB user,
                // an explicit LOGIN action or same-page=true, logs the client out, so the redirect
                // branch below runs with these parameters.
                if (!ValidateLoginSession(sysUser, sysPwd, tbUser, tbPwd, orclService, workspace, client)
                    //登录
                    || ACTION_LOGIN.Equals(action1, StringComparison.InvariantCultureIgnoreCase)
                    //强制登录
                    || TRUE_BOOLEAN_STRING.Equals(samePage, StringComparison.InvariantCultureIgnoreCase))
                {
                    client.LogOut(ApplicationInstance);
                    client = null;
                    blockLogout = true;
                    // RemoveAll clears entries but keeps the session, so the parameters stored
                    // below survive into the login page.
                    Session.RemoveAll();
                }
            }

            //统一进行加密
            string encryptPwd = Cryptography.Encrypt(sysPwd);

            // Validation above compared the plain system password; from here on only the encrypted
            // form is stored, while the TB password is stored as given.
            urlParameters[URLInvokingConstant.TBSYS_USER] = sysUser;
            urlParameters[URLInvokingConstant.TBSYS_PWD] = encryptPwd;
            urlParameters[URLInvokingConstant.TB_USER] = tbUser;
            urlParameters[URLInvokingConstant.TB_PWD] = tbPwd;
            urlParameters[URLInvokingConstant.ORCL_SERVICE] = orclService;
            urlParameters[URLInvokingConstant.WORKSPACE] = workspace;

            //表示没有登录，进行重定向到登录页
            if (null == client)
            {
                // The cookies and session entries carry the merged credentials to the login page
                // after the redirect.
                Utility.SetLoginCookies(Response, tbUser, sysUser, encryptPwd, orclService);
                Session[URLInvokingConstant.SESSION_SERVICE_PARAMETERS] = urlParameters;
                Session[URLInvokingConstant.SESSION_URLINVOKING_BLOCK_LOGOUT] = blockLogout;
                // Passing false does not end the response; nothing further runs because the other
                // branch is an else.
                Response.Redirect(LOGIN_PAGE_URL, false);
            }

            //登录，只是简单的新登录，不更改workspace
            else if (!ACTION_LOGIN.Equals(action1, StringComparison.InvariantCultureIgnoreCase))
            {
                // Reached only when the existing session matched and no fresh login was forced;
                // the assistant is created through the client and gets the merged parameters.
                assistant = (URLInvokingAssistant)client.CreateInstance(typeof(URLInvokingAssistant));
                assistant.Parameters = urlParameters;

                // Begin must precede PerformTask; Finish is called after the opening body tag, so
                // its output lands inside the page before the script.
                client.Begin(this);
                assistant.PerformTask();

                Response.Write("<html><body>\r\n");
                client.Finish(this);
                Response.Write(ATTENDED_JAVASCRIPT);
                Response.Write("</body></html>");
            }
        }
        #region catch exceptions
        catch (Exception ex)
        {
            // Errors from logout, login or the task become an XML body instead of an error page.
            ProcessException(Response, ex);
        }

        #endregion

        #endregion
    }

    private static bool ValidateLoginSession(string sysUser
        , string sysPwd
        , string tbUser
        , string tbPwd
        , string orclService
        , string workspace
        , Client webClient)
    {
        // A client without an Oracle connection never validates, so its session is always torn
        // down.
        Renritor.Data.Provider.ConnectionIdentifier.Oracle identifier = webClient.ConnectionIdentifier as Renritor.Data.Provider.ConnectionIdentifier.Oracle;
        // User names, service and workspace compare case-insensitively in the current culture,
        // while both passwords compare exactly; two nulls count as equal.
        return (null != identifier)
               && (string.Equals(sysUser, identifier.UserName, StringComparison.CurrentCultureIgnoreCase))
               && (string.Equals(sysPwd, identifier.Password))
               && (string.Equals(orclService, identifier.ServiceName, StringComparison.CurrentCultureIgnoreCase))
               && (string.Equals(tbUser, webClient.Username, StringComparison.CurrentCultureIgnoreCase))
               && (string.Equals(tbPwd, webClient.Password))
               && (string.Equals(workspace, webClient.GetSharedValue(SHARED_VALUE_WORKSPACE), StringComparison.CurrentCultureIgnoreCase));
    }

    /// <summary>
    /// Processes the exception.
    /// </summary>
    /// <param name="response">The response.</param>
    /// <param name="e">The e.</param>
    private static void ProcessException(System.Web.HttpResponse response, Exception e)
    {
        // Sets XML content type so the caller can parse the error fields.
        response.ContentType = "text/xml";

        StringBuilder content = new StringBuilder();

        // Ampersands are escaped first so the entities added for < and > are not escaped twice;
        // the type name is written without escaping.
        content.Append("<?xml version=\"1.0\" encoding=\"utf-8\" ?>\r\n")
            .Append("<Exception>\r\n")
            .Append("\t<Type>\r\n")
            .Append(e.GetType().FullName).Append("\r\n")
            .Append("\t</Type>\r\n")
            .Append("\t<Message>\r\n")
            .Append(e.Message.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")).Append("\r\n")
            .Append("\t</Message>\r\n")
            .Append("\t<StackTrace>\r\n")
            .Append(e.StackTrace.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")).Append("\r\n")
            .Append("\t</StackTrace>\r\n")
            .Append("</Exception>");

        response.Write(content.ToString());
    }
}
