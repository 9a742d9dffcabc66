/*
 * Signs a user in to the map viewer and then redirects to OpenProject.aspx. On first load,
 * Page_Load collects the login details from one of three sources: a login plug-in, query-string or
 * session-stored interface parameters, or login cookies. It keeps them as a LoginInfo in view
 * state and, when they suffice, sets a hidden flag so the next postback performs the login. That
 * postback, or the login button, calls VerifyConnect to open and check a system database
 * connection. ClientLogin then hands that connection to a Client, logs in, writes cookies and
 * session entries and redirects. The sysConnection and loginInfo fields carry state between these
 * methods within one request, while view state carries LoginInfo and the encrypted system password
 * across requests.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Web;
using System.Web.SessionState;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Text;
using Renritor.Config;
using Renritor.Util.Help;
using Renritor.Web.App;
using Renritor.Data;
using Renritor.Data.Provider;
using Renritor.Data.Sys;
using Renritor.Data.Util;
using Renritor.Exception;
using Renritor.Forms;
// The page's own controls, not the forms' controls of Renritor.Forms.
using Button = System.Web.UI.WebControls.Button;
using Label = System.Web.UI.WebControls.Label;
using TextBox = System.Web.UI.WebControls.TextBox;
using Renritor.TbpReader;
using Renritor.Web.App.URLInvoking;

/// <summary>
/// The login page of the MapGuide viewer.
/// </summary>
public class TBLogin : BasePage, IRequiresSessionState
{
    /// <summary>
    /// View-state key for the system password in the encrypted form it had when placed into
    /// Txt_SystemPassword. GetDecryptPassword compares the text box against it to tell whether the
    /// box still holds that encrypted value.
    /// </summary>
    private const string EncryptedPassword = "EncryptedPassword";
    protected HtmlHead Head1;
    protected Localize ConnectToTB;
    protected Localize Lbl_RenritorUser;
    protected Localize Lbl_UserName;
    protected TextBox Txt_Username;
    protected Localize PasswordText;
    protected TextBox Txt_Password;
    protected Localize Lcl_OptionsGroupCaption;
    protected Localize Lcl_SystemUserName;
    protected TextBox Txt_SystemUser;
    protected Localize Lcl_SystemUserPassword;
    protected TextBox Txt_SystemPassword;
    protected Localize Lcl_ServiceName;
    protected TextBox Txt_ServiceName;
    protected Button ButtonLogin;
    protected Button ButtonHelp;
    protected HtmlInputButton ButtonOptions;
    protected HtmlInputHidden IsButtonHelpClicked;
    protected HtmlInputHidden IsButtonLoginClicked;
    protected Localize PleaseWait;
    protected Label LabelError;
    protected HtmlForm LoginForm;
    /// <summary>
    /// Set by VerifyConnect even before Open runs, so a failed open still leaves it for
    /// CloseSysConnection. On success it is handed to the Client in ClientLogin.
    /// </summary>
    private Renritor.Data.Sys.SysConnection sysConnection = null;
    private AbstractLoginPlugIn loginPlugIn = null;
    private LoginInfo loginInfo = null;

    /// <summary>
    /// Hides the inherited member with a cast of Context.Profile; the cast throws if the context
    /// holds another profile type.
    /// </summary>
    protected new System.Web.Profile.DefaultProfile Profile
    {
        get
        {
            return ((System.Web.Profile.DefaultProfile)(Context.Profile));
        }
    }

    protected new ASP.global_asax ApplicationInstance
    {
        get
        {
            return ((ASP.global_asax)(Context.ApplicationInstance));
        }
    }

    /// <summary>
    /// Runs the Load handler for the login page.
    /// </summary>
    /// <param name="sender">
    /// The object that raises the event
    /// </param>
    /// <param name="e">
    /// Page event arguments
    /// </param>
    protected void Page_Load(Object sender, EventArgs e)
    {
        bool needLogin = true;
        // View state carries LoginInfo with its passwords and the encrypted system password, so
        // its encryption is requested on every load.
        Page.RegisterRequiresViewStateEncryption();
        LabelError.Visible = false;
        // The caption starts as OptionsHidden; the showOptions script below swaps it as the panel
        // toggles.
        ButtonOptions.Value = Resources.Resource.OptionsHidden;
        Page.Title = string.Format("{0}", ProductInfo.WebProductName);
        if (!Page.IsPostBack)
        {
            //Login plugin
            loginPlugIn = GetLoginPlugIn();
            // MAPAGENT is copied only when present, so an empty value leaves any earlier session
            // value in place.
            if (!string.IsNullOrEmpty(Request["MAPAGENT"]))
            {
                Session["MAPAGENT"] = Request["MAPAGENT"];
            }
            // The plug-in path is skipped when NOLOGINPLUGIN=true is passed in any letter case.
            if ((loginPlugIn != null) && !string.Equals(Request["NOLOGINPLUGIN"], "true", StringComparison.InvariantCultureIgnoreCase))
            {
                try
                {
                    // The plug-in resolves login details from the authenticated identity name. A
                    // null result shows an error and leaves needLogin true, so the form stays in
                    // use.
                    loginInfo = loginPlugIn.GetLoginInfo(HttpContext.Current.User.Identity.Name);
                    if (loginInfo != null)
                    {
                        needLogin = false;
                        // The hidden flag makes the postback branch below run the login when the
                        // form next posts.
                        IsButtonLoginClicked.Value = "true";
                        ViewState["LoginInfo"] = loginInfo;
                    }
                    else
                    {
                        DisplayErrorMsg(Resources.Resource.ErrorInvalidLoginInfo);
                    }
                }
                catch (Exception exception)
                {
                    // Plug-in exceptions are shown, not rethrown. loginInfo stays null, so a later
                    // flagged postback returns early at the null check.
                    DisplayErrorMsg(string.Format(Resources.Resource.ExceptionGetLoginInfo, exception.Message));
                }
            }
            else
            {
                //URL Parameters
                string username = Request.QueryString[URLInvokingConstant.TB_USER] ?? string.Empty;
                string systemUser = Request.QueryString[URLInvokingConstant.TBSYS_USER] ?? string.Empty;
                string systemPassword = Request.QueryString[URLInvokingConstant.TBSYS_PWD] ?? string.Empty;
                string serviceName = Request.QueryString[URLInvokingConstant.ORCL_SERVICE] ?? string.Empty;
                string password = string.Empty;
                string workspace = Request.QueryString[URLInvokingConstant.WORKSPACE] ?? string.Empty;
                //Interface Parameters
                NameValueCollection param = Session[URLInvokingConstant.SESSION_SERVICE_PARAMETERS] as NameValueCollection;
                // Session interface parameters are used only when the query string gives none of
                // user, system user, system password, service or workspace, and the session holds
                // a NameValueCollection.
                if (string.IsNullOrEmpty(username) && string.IsNullOrEmpty(systemUser) && string.IsNullOrEmpty(systemPassword) && string.IsNullOrEmpty(serviceName) && string.IsNullOrEmpty(workspace) && (param != null))
                {
                    //Interface Parameters
                    username = param[URLInvokingConstant.TB_USER] ?? string.Empty;
                    password = param[URLInvokingConstant.TB_PWD] ?? string.Empty;
                    systemUser = param[URLInvokingConstant.TBSYS_USER] ?? string.Empty;
                    serviceName = param[URLInvokingConstant.ORCL_SERVICE] ?? string.Empty;
                    systemPassword = param[URLInvokingConstant.TBSYS_PWD] ?? string.Empty;
                    workspace = param[URLInvokingConstant.WORKSPACE] ?? string.Empty;
                    Txt_Username.Text = username;
                    Txt_Password.Text = password;
                    Txt_SystemUser.Text = systemUser;
                    Txt_ServiceName.Text = serviceName;
                    Txt_SystemPassword.Text = systemPassword;

                    // A system password from parameters or cookies is treated as encrypted. The
                    // encrypted text goes to the text box and view state, and only the decrypted
                    // copy reaches the connection identifier.
                    ViewState[EncryptedPassword] = systemPassword;
                    systemPassword = Cryptography.Decrypt(systemPassword);
                    needLogin = false;
                    IsButtonLoginClicked.Value = "true";
                }
                else if (string.IsNullOrEmpty(username))
                {
                    //Cookies
                    Renritor.Web.Utility.GetLoginCookies(Request, ref username, ref systemUser, ref systemPassword, ref serviceName);
                    Txt_Username.Text = username;
                    Txt_SystemUser.Text = systemUser;
                    Txt_ServiceName.Text = serviceName;
                    Txt_SystemPassword.Text = systemPassword;
                    ViewState[EncryptedPassword] = systemPassword;
                    needLogin = string.IsNullOrEmpty(systemUser) || string.IsNullOrEmpty(systemPassword) || string.IsNullOrEmpty(serviceName);
                    systemPassword = Cryptography.Decrypt(systemPassword);
                }
                else
                {
                    //URL Parameters
                    password = Request.QueryString[URLInvokingConstant.TB_PWD] ?? string.Empty;
                    Txt_Username.Text = username;
                    Txt_Password.Text = password;
                    // The cookie fallback runs only when none of the three system values came in
                    // the query string. The cookie's user name is discarded in favour of the
                    // query-string user.
                    if (string.IsNullOrEmpty(systemUser) && string.IsNullOrEmpty(systemPassword) && string.IsNullOrEmpty(serviceName))
                    {
                        //Cookie
                        string tempUsername = string.Empty;
                        Renritor.Web.Utility.GetLoginCookies(Request, ref tempUsername, ref systemUser, ref systemPassword, ref serviceName);
                        Txt_SystemUser.Text = systemUser;
                        Txt_ServiceName.Text = serviceName;
                        Txt_SystemPassword.Text = systemPassword;
                        ViewState[EncryptedPassword] = systemPassword;
                        systemPassword = Cryptography.Decrypt(systemPassword);
                    }
                    else
                    {
                        //URL Parameters
                        Txt_SystemUser.Text = systemUser;
                        Txt_ServiceName.Text = serviceName;
                        // Here the system password is taken as plain text: it is not decrypted and
                        // view state gets no encrypted copy, so GetDecryptPassword later returns
                        // the box text unchanged.
                        Txt_SystemPassword.Text = systemPassword;
                    }

                    needLogin = false;
                    IsButtonLoginClicked.Value = "true";
                }

                // Database plug-ins are loaded before ConnectionIdentifier.Create, as
                // ButtonLogin_Click also does.
                PlugInSupport.EnsurePlugInsLoaded(PlugInType.Database);
                ConnectionIdentifier.Oracle oracleIdentifier = ConnectionIdentifier.Create<ConnectionIdentifier.Oracle>();
                oracleIdentifier.UserName = systemUser;
                oracleIdentifier.Password = systemPassword;
                oracleIdentifier.ServiceName = serviceName;                    
                // The workspace travels in LoginInfo; ClientLogin uses it as the Project parameter
                // of the redirect.
                loginInfo = new LoginInfo(username, password, oracleIdentifier, workspace);
            }
            ViewState["LoginInfo"] = loginInfo;
        }
        else //Postback
        {
            if (IsButtonLoginClicked.Value == "true") //Login
            {
                // The flag is reset before logging in, so a later postback such as the help button
                // does not repeat the login.
                IsButtonLoginClicked.Value = "false";
                loginInfo = ViewState["LoginInfo"] as LoginInfo;
                if (loginInfo == null)
                {
                    return;
                }

                // On failure VerifyConnect has already shown its error; only the connection is
                // left to close.
                if (VerifyConnect(loginInfo.ConnectionIdentifier, loginInfo.Username, loginInfo.Password))
                {
                    ClientLogin();
                }
                else
                {
                    CloseSysConnection(sysConnection);
                }
            }
        }

        if (!ClientScript.IsClientScriptBlockRegistered("showOptions"))
        {
            // showOptions toggles the gbSystemUser panel and its button caption: showing sets
            // OptionsHidden, hiding sets OptionsVisible. Braces are doubled because the script
            // passes through string.Format.
            ClientScript.RegisterClientScriptBlock(GetType(), "showOptions", string.Format(@"function showOptions(){{
	var gbSystemUser = document.getElementById('gbSystemUser');
	if (gbSystemUser.style.display == 'none'){{
		gbSystemUser.style.display = 'block';
		document.getElementById('ButtonOptions').value = '{0}';
	}}
	else {{
		gbSystemUser.style.display = 'none';
		document.getElementById('ButtonOptions').value = '{1}';
	}}
}}", Resources.Resource.OptionsHidden, Resources.Resource.OptionsVisible), true);
        }

        if (!ClientScript.IsStartupScriptRegistered("addPassword"))
        {
            StringBuilder sb = new StringBuilder();
            // The password boxes are refilled in the browser by a startup script on each load. The
            // values are JavaScript-string-encoded, so quotes or backslashes in a password cannot
            // end the literal.
            sb.AppendLine(string.Format("document.getElementById('Txt_Password').value = '{0}';", HttpUtility.JavaScriptStringEncode(Txt_Password.Text)));
            sb.AppendLine(string.Format("document.getElementById('Txt_SystemPassword').value = '{0}';", HttpUtility.JavaScriptStringEncode(Txt_SystemPassword.Text)));
            ClientScript.RegisterStartupScript(GetType(), "addPassword", sb.ToString(), true);
        }

        // With complete details, one startup call to showOptions toggles the system-user panel
        // from its rendered state.
        if (!needLogin && !ClientScript.IsStartupScriptRegistered("hideOptions"))
        {
            ClientScript.RegisterStartupScript(GetType(), "hideOptions", "showOptions();", true);
        }
    }

    protected void Page_Error(object sender, EventArgs e)
    {
        Exception exc = Server.GetLastError();
        // Only request-validation failures are handled here, for example markup-like text posted
        // in a field; any other error returns and follows normal error handling.
        if (!(exc is HttpRequestValidationException))
        {
            return;
        }

        HttpContext.Current.Response.Write(string.Format(@"{0}<br/>{1}<a href=""javascript:history.back(0);"">{2}</a>", Resources.Resource.NotValidLogin, Resources.Resource.MainReturnTo, Resources.Resource.MainTBWebLoginPage));
        
        // Clearing the error stops the default error page, so the written message with its
        // history-back link is the whole response.
        HttpContext.Current.Server.ClearError();
    }

    /// <summary>
    /// Log the user in the MapGuide viewer.
    /// </summary>
    private void ClientLogin()
    {
        // Login is refused when the session already holds a logged-in client. The connection from
        // VerifyConnect is closed because no client will take it.
        if (!ValidateLogin())
        {
            CloseSysConnection(sysConnection);
            return;
        }

        // Both callers store LoginInfo in view state just before calling, so this reads their
        // value.
        loginInfo = ViewState["LoginInfo"] as LoginInfo;
        if (loginInfo == null)
        {
            DisplayErrorMsg(Resources.Resource.ErrorInvalidLoginInfo);
            return;
        }

        Client client = new Client();
        string mapInterface = Page.Request.QueryString["MapInterface"];
        if (string.IsNullOrEmpty(mapInterface))
        {
            // MapInterface defaults to "MapGuide". ShowSource is true only when the parameter
            // equals "true", ignoring case.
            mapInterface = "MapGuide";
        }
        string showSource = Page.Request.QueryString["ShowSource"];
        client.Username = loginInfo.Username;
        client.Password = loginInfo.Password;        
        client.ConnectionIdentifier = loginInfo.ConnectionIdentifier;
        client.ApplicationKey = "WebTUX";
        client.ShowSource = string.Equals("true", showSource, StringComparison.InvariantCultureIgnoreCase);
        client.MapInterface = mapInterface;
        // The open system connection is handed to the client rather than closed here.
        client.SysConnection = sysConnection;
        if (client.Login(this))
        {
            client.SetLoginInfo(loginInfo);

            // Cookies are written only when a system user was entered. The password is decrypted
            // by GetDecryptPassword and encrypted again, so the cookie holds encrypted text
            // whether the box had plain or encrypted text.
            if (!string.IsNullOrEmpty(Txt_SystemUser.Text))
            {
                Renritor.Web.Utility.SetLoginCookies(Response, client.Username, Txt_SystemUser.Text, Cryptography.Encrypt(GetDecryptPassword()), Txt_ServiceName.Text);
            }

            //Interface Parameters
            if (Request[URLInvokingConstant.ACTION] != null)
            {
                // When the request carries an action parameter, its parameters are kept in session
                // for the interface-parameter path of a later load.
                Session[URLInvokingConstant.SESSION_SERVICE_PARAMETERS] = Renritor.Web.Utility.GetParameterFromRequest(Request);
            }
       
            Session["TBMAPINTERFACE"] = client.MapInterface;

            string workspace = loginInfo.Workspace;
            if (!string.IsNullOrEmpty(workspace))
            {
                // With a workspace the redirect does not end the response; without one,
                // endResponse true stops the page after the redirect.
                Response.Redirect(@"OpenProject.aspx?Project=" + workspace, false);
            }
            else
            {
                Response.Redirect(@"OpenProject.aspx", true);
            }
        }
        else
        {
            // A failed client login shows the client's error text and disposes the client.
            DisplayErrorMsg(client.ErrorText);
            client.Dispose();
        }
    }

    private void DisplayErrorMsg(string msg)
    {
        // Empty messages are ignored, so the label stays hidden as Page_Load set it.
        if (string.IsNullOrEmpty(msg))
        {
            return;
        }

        LabelError.Text = msg;     
        LabelError.Height = 192;
        LabelError.Width = 445;
        LabelError.Visible = true;
    }

    /// <summary>
    /// Checks that no user is logged in yet in this session.
    /// </summary>
    private bool ValidateLogin()
    {
        // Check whether loging has occurred
        Client loginedClient = (Client)Session["TBWeb"];
        // A null "TBWeb" session entry means nobody is logged in yet in this session.
        if (loginedClient == null)
        {
            return true;
        }

        string registeredUser = string.Format(Resources.Resource.LoginYouAreAlreadyLoggedIn, loginedClient.Username);
        DisplayErrorMsg(registeredUser);
        return false;
    }

    protected void ButtonHelp_Click(object sender, EventArgs e)
    {
        // The hidden field records that help was requested for the page's client side.
        HelpUtility.ShowWebHelp(this, Resources.Resource.Helpchange_password_form_dialog_box);
        IsButtonHelpClicked.Value = "true";
    }

    protected void ButtonLogin_Click(object sender, EventArgs e)
    {
        PlugInSupport.EnsurePlugInsLoaded(PlugInType.Database);
        ConnectionIdentifier.Oracle oracleIdentifier = ConnectionIdentifier.Create<ConnectionIdentifier.Oracle>();
        oracleIdentifier.UserName = Txt_SystemUser.Text;
        oracleIdentifier.Password = GetDecryptPassword();
        oracleIdentifier.ServiceName = Txt_ServiceName.Text;
        loginInfo = new LoginInfo(Txt_Username.Text, Txt_Password.Text, oracleIdentifier, string.Empty);

        ViewState["LoginInfo"] = loginInfo;
        // As in the flagged postback path, a failed verification only needs the connection closed;
        // VerifyConnect shows the error.
        if (VerifyConnect(loginInfo.ConnectionIdentifier, loginInfo.Username, loginInfo.Password))
        {
            ClientLogin();
        }
        else
        {
            CloseSysConnection(sysConnection);
        }
    }

    private bool VerifyConnect(ConnectionIdentifier sysIdentifier, string userName, string userPassword)
    {
        string errorText = null;
        try
        {
            sysConnection = new Renritor.Data.Sys.SysConnection(sysIdentifier);
            sysConnection.Open();
            // The user name WINDOWS_USERNAME, trimmed and in any case, selects the
            // operating-system identity instead of a named user. It requires a non-empty
            // User.Identity.Name.
            if ("WINDOWS_USERNAME".Equals(userName.Trim(), StringComparison.InvariantCultureIgnoreCase))
            {
                if (string.IsNullOrEmpty(User.Identity.Name))
                {
                    DisplayErrorMsg(Resources.Resource.Exception_IntegrateWindowsAuthentication);
                    return false;
                }

                sysConnection.SetSelectedUserToOSUser(User);
            }
            else
            {
                sysConnection.SetSelectedUser(userName, userPassword);
            }

            // The check fills errorText. Any non-zero result stops the login with that text, and
            // only a zero result goes on to load the meta tables.
            int checkResult = sysConnection.CheckStructureVersion(ref errorText);
            if (checkResult != 0)
            {
                DisplayErrorMsg(errorText);
                return false;
            }
            sysConnection.LoadMetaTables();
            return true;
        }
        catch (Renritor.Data.InvalidUsernameException tue)
        {
            DisplayErrorMsg(tue.Message);
            return false;
        }
        catch (Renritor.Data.InvalidPasswordException tue)
        {
            DisplayErrorMsg(tue.Message);
            return false;
        }
        catch (OSGeo.MapGuide.MgFdoException e)
        {
            string errMsg = e.Message;
            // Only the text after the first newline is shown: "A\nB" displays "B", and a message
            // without a newline is shown whole.
            int pos = errMsg.IndexOf('\n');
            if (pos != -1)
            {
                errMsg = errMsg.Substring(pos + 1);
            }

            DisplayErrorMsg(errMsg);
            return false;
        }
        catch (TBException tbe)
        {
            // The four caught exception types become messages and a false result; any other
            // exception type propagates to the caller.
            DisplayErrorMsg(string.Format(Resources.Resource.ExceptionSystemUserSettingError, tbe.Message));
            return false;
        }
    }

    private void CloseSysConnection(SysConnection sysConn)
    {
        if (sysConn == null)
        {
            return;
        }

        // The connection is closed before it is disposed.
        sysConn.Close();
        sysConn.Dispose();
        sysConn = null;
    }

    private string GetDecryptPassword()
    {
        // If the box still equals the encrypted value put there on first load, the user left it
        // unchanged and it is decrypted. Example: view state "E1" with box "E1" returns
        // Decrypt("E1"); box "secret" returns "secret".
        if ((ViewState[EncryptedPassword] != null) && ((string)ViewState[EncryptedPassword] == Txt_SystemPassword.Text))
        {
            return Cryptography.Decrypt(Txt_SystemPassword.Text);
        }
        else
        {
            return Txt_SystemPassword.Text;
        }
    }

    private AbstractLoginPlugIn GetLoginPlugIn()
    {
        IList<AbstractLoginPlugIn> loginPlugInList = AbstractLoginPlugIn.GetLoginPlugIns();
        foreach (AbstractLoginPlugIn plugIn in loginPlugInList)
        {
            // The first plug-in in list order whose Initialize(null) returns true is used; with
            // none, the result is null and the URL and cookie path runs.
            if (plugIn.Initialize(null))
            {
                return plugIn;
            }
        }
        return null;
    }
}
