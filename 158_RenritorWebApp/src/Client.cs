/*
 * Runs one user's web application in a separate AppDomain and relays each ASP.NET page request
 * into it and the output back. Login creates the domain, sets up logging and the product there,
 * builds the web client through a factory, and registers this object in the application-wide
 * "TBWebClients" table under Sid and in session "TBWeb". ApplicationLogin then logs in to the
 * application with the credentials. Execute, Map, FileUpload and Begin/Finish stamp WebLastAction,
 * copy page data in with PageToClient, call the client, and copy the response and session values
 * back with ClientToPage. LogOut unloads the domain, closes the connection, removes the table
 * entry and recreates a shared workaround domain.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Collections.Specialized;
using System.IO;
using System.Reflection;
using System.Security;
using System.Security.Principal;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Runtime.CompilerServices;
using OSGeo.MapGuide;
using Renritor.Data.Provider;
using Renritor.Web.App.MapSwitch;
using Renritor.Web.App.Properties;

namespace Renritor.Web.App
{
    /// <summary>
    /// 웹 어플리케이션에서 Forms.WebApp를 실행하고
    /// 웹 페이지에서 웹 어플리케이션으로의 입력을 팬드하는 클래스.
    /// 이 developer가 Client를 사용하는 방법은
    /// <list type="number">
    ///     <item>웹 페이지에 Client 클래스를 생성합니다.
    ///         <para><c>Client client = new Client()</c></para>
    ///         </item>
    ///     <item><c>Login()</c>을 수행합니다.
    ///         <para><c>client.Login(this);</c></para>
    ///         <para>일반적으로 하나의 웹 페이지에서 한번만 수행하면 나머지 웹
    ///             페이지들은 이곳에서 만들어진 사용자와 계속 사용할 수 있습니다.</para></item>
    ///     <item><c>Execute()</c>로 실행합니다
    ///         <para><c>client.Execute(this);</c></para>
    ///     </item>
    /// </list>
    /// </summary>
    public class Client : IDisposable
    {
        /// <summary>
        /// Defaults passed to WebLogin by ApplicationLogin when the caller sets nothing; the
        /// password is empty by default.
        /// </summary>
        private String mUsername = "Renritor";
        private String mPassword = "";
        private String mMapInterface = "MapGuideWeb";
        private String mApplicationKey = "Unkown";
        private String mErrorText = "";
        private String mSystemUserName = "";
        private String mSystemUserPassword = "";
        private String mServiceName = "";
        /// <summary>
        /// Proxy to the web application object created inside mClientDomain by Login; every request
        /// method relays through it, so calls cross the domain boundary.
        /// </summary>
        private Renritor.Forms.WebClient.IClient mWebClient = null;
        /// <summary>
        /// Created in Login, and unloaded and set to null in Dispose.
        /// </summary>
        private AppDomain mClientDomain = null;
        /// <summary>
        /// Closed and disposed both at the start of ApplicationLogin and in Dispose, then set to
        /// null so the next pass skips it.
        /// </summary>
        private Renritor.Data.Sys.SysConnection sysConnection = null;


        private static readonly log4net.ILog logger = log4net.LogManager.GetLogger(typeof(Client));
        /// <summary>
        /// 생성자. 새로운 클라이언트를 만든다.
        /// </summary>
        public Client()
        {
            // "S" followed by the 32 hex digits of a new GUID with dashes removed, 33 characters
            // in all. It keys the TBWebClients table and names the app domains. It is cleared to
            // "" on logout or a failed application login, after which Login refuses this object.
            Sid = string.Format("S{0}", System.Guid.NewGuid().ToString().Replace("-", ""));
        }

        /// <summary>
        /// 이 시스템에 로그인할 때 사용하는 사용자의 이름. 또는 로그인 아이디
        /// </summary>
        public String ApplicationKey
        {
            get { return mApplicationKey; }
            set { mApplicationKey = value; }
        }

        /// <summary>
        /// 클라이언트에서 맵을 제어하는 곳을 지정한다. 
        /// <list type="Bullet">
        /// <item>
        /// <description>
        /// &quot;SERVER&quot;는 서버에서 맵 상호 동작을 한다.
        /// </description>
        /// </item>
        /// <item>
        /// <description>
        /// &quot;MapguideXXX&quot;는 MapguideXXX를 자바스크립트로 실행한다.
        /// </description>
        /// </item>
        /// </list>
        /// 이 프로퍼티 사용할 수 있는 값은 renritor.forms.MapInterface.xml에 있다.
        /// </summary>
        
        public String MapInterface
        {
            get { return mMapInterface; }
            set { mMapInterface = value; }
        }
        /// <summary>
        /// Login ID
        /// </summary>
        public String Username
        {
            get { return mUsername; }
            set { mUsername = value; }
        }
        /// <summary>
        /// Password
        /// </summary>
        public String Password
        {
            get { return mPassword; }
            set { mPassword = value; }
        }
        /// <summary>
        /// 에러가 있으면 출력의 결과가 실려온다.
        /// </summary>
        public String ErrorText
        {
            // Set by failed Login and ApplicationLogin calls, and cleared only by a successful
            // ApplicationLogin.
            get { return mErrorText; }
        }
        /// <summary>
        /// client id
        /// </summary>
        public String Sid
        {
            get;
            private set;
        }
        /// <summary>
        /// 소스를 클라이언트에 보여줄 지 여부
        /// </summary>
        public bool ShowSource
        {
            get;
            set;
        }
        /// <summary>
        /// 로그인 여부
        /// </summary>
        public bool IsLoggedIn
        {
            // True only after Login succeeds; Execute, Map, FileUpload, Info, Begin, Finish,
            // CreateInstance, GetLogic and UnloadLogic return early while it is false. Dispose
            // clears it.
            get;
            private set;
        }
        public bool IsApplicationLoggedIn
        {
            // Set only by ApplicationLogin; no method in this class reads it.
            get;
            private set;
        }
        /// <summary>
        /// 다른 DBMS에 연결하기 위한 사용자 아이디
        /// </summary>
        public String SystemUserName
        {
            set { mSystemUserName = value; }
            get { return mSystemUserName; }
        }
        /// <summary>
        /// 다른 DBMS에 연결하기 위한 사용자 비밀번호
        /// </summary>
        public String SystemUserPassword
        {
            set { mSystemUserPassword = value; }
            get { return mSystemUserPassword; }
        }
        public String ServiceName
        {
            set { mServiceName = value; }
            get { return mServiceName; }
        }

        public Renritor.Data.Sys.SysConnection SysConnection
        {
            get { return sysConnection; }
            set { sysConnection = value; }
        }

        public ConnectionIdentifier ConnectionIdentifier
        {
            get; set;
        }

        public Renritor.Forms.WebViewerType WebViewerType
        {
            get; set;
        }

        public void Dispose()
        {
            // Passes a null application, so only the client-side teardown runs: the workaround
            // domain, the session entry and the table entry are left alone. Nothing happens unless
            // the client is logged in.
            LogOut(null);
        }

        /// <summary>
        /// Gets the directory for our current DLL.
        /// </summary>
        public static String BinDirectory
        {
            get
            {
                // The folder of the code base's local path (the bin folder, not a shadow copy), with
                // the separator of this system at its end.
                return Path.GetDirectoryName(new Uri(Assembly.GetExecutingAssembly().CodeBase).LocalPath) + Path.DirectorySeparatorChar;
            }
        }

        /// <summary>
        /// Teardown shared by LogOut and the failure paths of Login and ApplicationLogin. With a
        /// null app it only logs out the web client, unloads the client domain and closes the
        /// connection; with an app it also replaces the workaround domain and removes this client
        /// from session and application state.
        /// </summary>
        private void Dispose(HttpApplication app)
        {
            // Cleared first, so request methods that check it return early once teardown has
            // started.
            IsLoggedIn = false;

            
            if (mWebClient != null)
            {
                // WebLogOut is a call into the client domain, so it must run before that domain is
                // unloaded further down.
                mWebClient.WebLastAction = DateTime.Now;
                mWebClient.WebLogOut();
            }

            //
            // 변경된 세션의 Application에 대한 Workaround를 작동시킨다. MG2008SP1에서 none있을 경우 발생하는 에러를 피하는 방법.
            //
            AppDomainSetup domainSetup = new AppDomainSetup();
            String baseDir = Client.BinDirectory;
            AppDomainSetup currentDomainSetup = AppDomain.CurrentDomain.SetupInformation;

            //
            // Workaround Setting
            //
            domainSetup.ApplicationName = "TBClientWR" + Sid;
            domainSetup.ApplicationBase = Client.BinDirectory;
            domainSetup.ConfigurationFile = currentDomainSetup.ConfigurationFile;
            domainSetup.PrivateBinPath = currentDomainSetup.PrivateBinPath;
            // The base (the bin folder) is searched too: Mono drops the host's private path, the bin folder
            // without its separator, where the site's path holds a '.'.
            domainSetup.ShadowCopyFiles = bool.TrueString;
            domainSetup.CachePath = currentDomainSetup.CachePath;

            if (app != null)
            {
                lock (lockObj)
                {
                    // One workaround domain per application is kept in application state. Under
                    // the shared lock the old one is unloaded and a new one is created and stored,
                    // so two logouts at once cannot both replace it.
                    AppDomain wrDomain = (AppDomain)app.Application["TBWorkaround"];
                    MapGuideWorkAround mgWorkaround;

                    if (wrDomain  != null )
                    {
                        AppDomain.Unload(wrDomain);
                    }

                    wrDomain = AppDomain.CreateDomain("TBWorkaround", null, domainSetup);
                    app.Application["TBWorkaround"] = wrDomain;


                    // MapGuideWorkAround is instantiated from this assembly inside the new domain,
                    // and its Init runs there through the proxy.
                    mgWorkaround = (MapGuideWorkAround)wrDomain.CreateInstanceFromAndUnwrap(baseDir + "Renritor.Web.App.dll",
                               "Renritor.Web.App.MapGuideWorkAround");
                    mgWorkaround.Init();                    
                }
            }

            // The client domain is unloaded only after WebLogOut above, then set to null so a
            // second Dispose skips it.
            if (mClientDomain != null)
            {
                AppDomain.Unload(mClientDomain);
                mClientDomain = null;
            }

            if ( sysConnection != null )
            {
                this.sysConnection.Close();
                this.sysConnection.Dispose();
                this.sysConnection = null;
            }


            if ( app != null )
            {
                // Session and table cleanup need the application; callers that pass null clear the
                // session themselves.
                app.Session["TBWeb"] = null;

                lock (lockObj)
                {
                    if (app.Application["TBWebClients"] != null)
                    {
                        Hashtable oClients = (Hashtable)app.Application["TBWebClients"];
                        // Removes the entry by Sid and then clears Sid, so this object cannot log
                        // in again because Login rejects an empty Sid.
                        oClients.Remove(this.Sid);
                        this.Sid = "";
                    }
                }
            }
        }

        /// <summary>
        /// 웹 서비스에 로그인할 수 있다.
        /// </summary>
        public bool Login(System.Web.UI.Page page)
        {
            // An empty Sid means this object was already logged out or failed ApplicationLogin, so
            // a new Client is needed.
            if (this.Sid == "")
            {
                mErrorText = Resources.ClientCreateANewObject;
                return false;
            }

            // A second Login on the same object is rejected rather than creating another domain.
            if (IsLoggedIn)
            {
                mErrorText = Resources.ClientYouAreAlreadyLog;
                return false;
            }

            String baseDir = Client.BinDirectory;
            try
            {
                AppDomainSetup domainSetup = new AppDomainSetup();
                AppDomainSetup currentDomainSetup = AppDomain.CurrentDomain.SetupInformation;

                //
                // Application Setting
                //
                domainSetup.ApplicationName = "TBClient" + Sid;
                // The session domain copies the host's config and private path and uses shadow
                // copies, so the DLLs it loads are not locked.
                domainSetup.ApplicationBase = baseDir;
                domainSetup.ConfigurationFile = currentDomainSetup.ConfigurationFile;
                domainSetup.PrivateBinPath = currentDomainSetup.PrivateBinPath;
                // The base (the bin folder) is searched too: Mono drops the host's private path, the bin
                // folder without its separator, where the site's path holds a '.'.
                domainSetup.ShadowCopyFiles = bool.TrueString;
                domainSetup.CachePath = currentDomainSetup.CachePath;

                // Active Service가 없으면 ArgumentOutOfRangeException이 발생한다.
                // 여기서는 처리하지 않는데, 웹 서비스 전체가 리셋되면서 자동으로 복구될 것으로 기대하기 때문임.
                mClientDomain = AppDomain.CreateDomain("TBClient" + this.Sid, null, domainSetup);

                // Init runs inside the new domain, setting up log4net and the current product
                // there before the factory creates the web application that relies on them.
                AppDomainStarter objAppDomainStarter = (AppDomainStarter)mClientDomain.CreateInstanceFromAndUnwrap(baseDir + "Renritor.Web.App.dll",
                    "Renritor.Web.App.AppDomainStarter");

                objAppDomainStarter.Init();

                // The factory is created in the client domain and builds the WebApp from the Forms
                // assembly in the bin folder. The result comes back as a proxy typed as IClient.
                Renritor.Forms.WebClient.Factory factory = (Renritor.Forms.WebClient.Factory)mClientDomain.CreateInstanceFromAndUnwrap(baseDir + "Renritor.Forms.dll",
                    "Renritor.Forms.WebClient.Factory");


                this.mWebClient = factory.Create(Client.BinDirectory + "Renritor.Forms.dll",
                    "Renritor.Forms.WebClient.WebApp");

                mWebClient.WebLastAction = DateTime.Now;
                // The check and creation of the table are locked, so two logins arriving
                // together share one table.
                lock (lockObj)
                {
                    if (page.Application["TBWebClients"] == null)
                        page.Application["TBWebClients"] = new Hashtable();

                    Hashtable clients = (Hashtable)page.Application["TBWebClients"];

                    page.Session["TBWeb"] = this;
                    // Hashtable.Add throws ArgumentException on a duplicate Sid, which lands in
                    // the catch below and fails the login.
                    clients.Add(this.Sid, this);
                }

                IsLoggedIn = true;
                return true;
            }
            catch (System.Exception excpt)
            {
                // Dispose(null) unloads any domain already created. The message gets the exception
                // text, the bin folder and the assembly code base.
                IsLoggedIn = false;
                Dispose(null);

                page.Session["TBWeb"] = null;

                mErrorText = String.Format(Resources.ClientRenritorWebClientErrorLogin, excpt.Message, baseDir, System.Reflection.Assembly.GetExecutingAssembly().CodeBase);
                return false;
            }
        }
        /// <summary>
        /// Application의 로그인을 실행한다. Startup과 관련된 부분은 여기서 처리한다.
        /// </summary>
        public bool ApplicationLogin(System.Web.UI.Page page)
        {
            String baseDir = Client.BinDirectory;

            // A connection left over from an earlier application login is closed before logging in
            // again.
            if (sysConnection != null)
            {
                sysConnection.Close();
                sysConnection.Dispose();
                sysConnection = null;
            }

            try
            {
                // mWebClient is set only by a successful Login; without it this line throws, and
                // the catch below reports the login error.
                this.mWebClient.WebLastAction = DateTime.Now;

                // 검색 후기 출력에 대한 IP를 전송한다. 로그 중의 하나임.
                // LogInterface는 Login중에서 Delay의 가능성이 있는 코드를 Delay하게 한다.
                String loginInfo = String.Format(Resources.InfoID, page.User.Identity.Name) + "<BR>"
                    + String.Format(Resources.InfoIP, page.Request.ServerVariables["REMOTE_HOST"]);
                // loginInfo above is HTML text: the identity line and the REMOTE_HOST line joined
                // by "<BR>". The same REMOTE_HOST value is also passed on its own.
                String remoteIP = page.Request.ServerVariables["REMOTE_HOST"];
                

                // Page data is pushed before WebLogin and the client's response is copied back
                // after it, the same pattern as Execute.
                this.PageToClient(page, this.mWebClient);

                String loginResult = mWebClient.WebLogin(
                    Sid,
                    ConnectionIdentifier,
                    Username, 
                    Password, 
                    loginInfo, 
                    remoteIP, 
                    page.User, 
                    page.Request.Browser.Browser, 
                    MapInterface, 
                    ApplicationKey, 
                    ShowSource, 
                    false
                );

                ClientToPage(mWebClient, page);
                
                // WebLogin returns an empty string on success; any other text is treated as the
                // error and stored in ErrorText.
                if (loginResult == "")
                {
                    IsApplicationLoggedIn = true;
                    mErrorText = "";
                    return true;
                }
                else
                {
                    IsApplicationLoggedIn = false;
                    // The table entry is removed under the lock because Dispose(null) does not
                    // touch it. Dispose also clears IsLoggedIn, and Sid is cleared so this object
                    // cannot log in again.
                    lock (lockObj)
                    {
                        Hashtable clients = page.Application["TBWebClients"] as Hashtable;
                        if (clients != null)
                            clients.Remove(this.Sid);
                    }
                    Dispose(null);

                    page.Session["TBWeb"] = null;
                    mErrorText = loginResult;
                    this.Sid = "";
                    return false;
                }
            }
            catch (System.Exception excpt)
            {
                IsApplicationLoggedIn = false;
                lock (lockObj)
                {
                    Hashtable clients = page.Application["TBWebClients"] as Hashtable;
                    if (clients != null)
                        clients.Remove(this.Sid);
                }
                Dispose(null);

                page.Session["TBWeb"] = null;

                // Only the exception message goes to ErrorText; the bin folder and code base go to
                // the log.
                mErrorText = String.Format(Resources.ClientRenritorWebClientErrorLogin, excpt.Message);

                logger.Error(string.Format("Error in login:{0}\r\nPath1:{1}\r\nPath2:{2}", excpt.Message, baseDir, System.Reflection.Assembly.GetExecutingAssembly().CodeBase), excpt);

                return false;
            }
        }
        /// <summary>
        /// 로그아웃.
        /// </summary>
        public void LogOut(System.Web.HttpApplication app)
        {
            // Does nothing unless logged in, so repeated LogOut or Dispose calls have no effect.
            if (IsLoggedIn == false) return;

            Dispose(app);
        }

        /// <summary>
        /// 웹 서비스를 만들고 웹 페이지의 입력 대해 웹 어플리케이션을 수행한
        /// 다음 출력 결과를 웹 페이지로 팬드한다.
        /// </summary>
        public void Execute(System.Web.UI.Page page)
        {
            if (IsLoggedIn == false)
            {
                page.Response.Write(Resources.ClientYouAreNotLogged);
                return;
            }

            String target = GetTarget(page);
            // For the Fusion menu and toolbar targets, the map name is first synced from the
            // request's SESSION and MAPNAME values.
            if (String.Equals("FusionAppMenus", target, StringComparison.InvariantCultureIgnoreCase) || String.Equals("FusionToolBar", target, StringComparison.InvariantCultureIgnoreCase))
            {
                this.FusionSetMapName(page);
            }

            // The opener is created inside the client domain through CreateInstance; if the cast
            // yields null, nothing is written.
            WorkspaceOpener opener = CreateInstance(typeof(WorkspaceOpener)) as WorkspaceOpener;
            if (opener == null) return;

            // Until the workspace is ready, a workspace named by the shared value "TBWorkspace" is
            // opened if none is open yet. Script-type targets get a wait script, and page targets
            // get a wait page. For "/app/Main.aspx" the status URL becomes
            // "/app/WorkspaceOpenStatus.aspx", and the raw URL is passed along for returning.
            if (!opener.IsWorkspaceReady)
            {
                if (opener.Status == WorkspaceOpenStatus.NoWorkspace) opener.OpenWorkspace(GetSharedValue("TBWorkspace"));
                if (IsTargetScript(target))
                {
                    page.Response.Write(WorkspaceOpener.GetWaitScript());
                    return;
                }
                else
                {
                    page.Response.Write(opener.GetWaitPageHTML(page.Request.Path.Replace(GetPageNameFromURL(page.Request.Path), "WorkspaceOpenStatus"), page.Request.RawUrl));
                    return;
                }
            }

            // 멥정의별 세션의 초기화
            try
            {
                // The map list is loaded once per session using the shared "MgLocale" value. A
                // MapSwitchException is swallowed, leaving the session entry null, so loading is
                // tried again on the next Execute.
                if (page.Session["TB_SESSION_MAPS"] as MapInfo[] == null)
                {
                    try
                    {
                        page.Session["TB_SESSION_MAPS"] = ((MapInfoGetter)CreateInstance(typeof(MapInfoGetter))).MapInfos(GetSharedValue("MgLocale"));
                    }
                    catch (MapSwitchException) { }
                }
                mWebClient.WebLastAction = DateTime.Now;

                PageToClient(page, mWebClient);

                mWebClient.WebExecute();

                ClientToPage(mWebClient, page);

                // A server-side interaction runs while the web application has set
                // "INTERACTIONASSEMBLYNAME". The name is cleared before RunClass, so the loop ends
                // unless WebReturnToInteraction sets it again. Page data is pushed before, and the
                // response copied after, each round.
                String interactionAssemblyName = mWebClient.WebGetSharedValue("INTERACTIONASSEMBLYNAME");
                while (interactionAssemblyName != "")
                {
                    String interactionClassName = mWebClient.WebGetSharedValue("INTERACTIONCLASSNAME");
                    mWebClient.WebSetSharedValue("INTERACTIONASSEMBLYNAME", "");

                    String interactionResult = RunClass(page, interactionAssemblyName, interactionClassName);

                    mWebClient.WebLastAction = DateTime.Now;

                    PageToClient(page, mWebClient);

                    mWebClient.WebReturnToInteraction(interactionResult);

                    ClientToPage(mWebClient, page);

                    interactionAssemblyName = mWebClient.WebGetSharedValue("INTERACTIONASSEMBLYNAME");
                }
            }
            catch (System.Exception excpt)
            {
                // The error is written twice: as HTML-encoded text, and as a JavaScript alert
                // whose text is escaped with ToJava.
                String strMessage = String.Format(Resources.ClientRenritorWebClientErrorExecute, HttpUtility.HtmlEncode(excpt.Message), HttpUtility.HtmlEncode(excpt.Source), HttpUtility.HtmlEncode(excpt.StackTrace));
                page.Response.Write(strMessage);

                // 에러가 나더라도 일단 출력은 할 수 있게 해준다.
                String errString = String.Format(Resources.ClientErrorInWebApp, excpt.Message, excpt.Source, excpt.StackTrace);

                page.Response.Write("<script language='JavaScript'>\n");
                page.Response.Write("<!--\n");
                page.Response.Write("alert('" + Forms.Tools.ToJava(errString) + "');\n");
                page.Response.Write("//-->\n");
                page.Response.Write("</script>\n");
            }
        }

        private void FusionSetMapName(System.Web.UI.Page page)
        {
            // Request[...] looks through the query string, form, cookies and server variables.
            String mgsession = page.Request["SESSION"];
            String mapdef = page.Request["MAPNAME"];

            mapdef = page.Server.UrlDecode(mapdef);

            // The map name is changed only when both values are present and SESSION equals the
            // MapGuide session held by the web client.
            if (String.IsNullOrEmpty(mgsession) || String.IsNullOrEmpty(mapdef) || !ValidateMGSession(mgsession))
            {
                return;
            }

            //
            // 웹서비스에 AppServerMachine에 셋팅된 MapName를 설정하기 위해 화면에서 전달된 mapdef로 MapName를 설정한다.
            //
            MapSwitchUtil.SetFusionMapNameForMapDefinition(mapdef, (MapInfo[])page.Session["TB_SESSION_MAPS"], this);
            SetMapName(mapdef);
        }

        private static String GetTarget(System.Web.UI.Page page)
        {
            // Precedence is query string, then form, then the session's "Target" entry, then an
            // empty string.
            String target = page.Request.QueryString["Target"];
            if (!String.IsNullOrEmpty(target)) return target;

            target = page.Request.Form["Target"];
            if (!String.IsNullOrEmpty(target)) return target;

            target = page.Session["Target"] as String;
            if (String.IsNullOrEmpty(target)) return String.Empty;

            return target;
        }

        private static bool IsTargetScript(string target)
        {
            // Script and data targets, which get a wait script rather than a wait page while the
            // workspace opens; matching is case-sensitive.
            return target == "Execute" || target == "Data" || target == "Feedback" || target == "Customize" || target == "FusionToolBar" || target == "FusionAppMenus" || target == "FusionCurrentDocumentName" || target == "Empty";
        }

        private static string GetPageNameFromURL(string pageURL)
        {
            // Strips the folder, any query and the extension, e.g. "/x/Main.aspx?a=1" becomes
            // "Main.aspx?a=1", then "Main.aspx", then "Main". A name without a dot is returned as
            // is.
            int index = pageURL.LastIndexOf('/');
            if (index != -1)
                pageURL = pageURL.Substring(index + 1);

            index = pageURL.IndexOf('?');
            if (index != -1)
                pageURL = pageURL.Substring(0, index);

            index = pageURL.IndexOf('.');
            if (index == -1) return pageURL;
            return pageURL.Substring(0, index);
        }

        /// <summary>
        /// 웹 서비스를 만들고 웹 페이지의 입력 대해 웹 어플리케이션을 수행한
        /// 다음 출력 결과를 웹 페이지로 팬드한다. 상호 동작중의 코드는 즉석 플러그인 처리 없이
        /// 바로 실행된다. 일반적인 웹 어플리케이션의 용도로 사용됨.
        /// </summary>
        public string RunClass(System.Web.UI.Page page, String interactionAssemblyName, String interactionClassName)
        {
            Assembly interactionAssemblyFile;
            Renritor.Forms.Web.InteractionPage interactionAssembly;
            Type classObj;
            Object[] args;

            try
            {
                // LoadFrom loads the assembly into the current domain, not the client domain.
                // GetType ignores case and throws if the class is missing, and the class needs a
                // constructor that takes the page. Any failure writes an HTML-encoded message and
                // returns "".
                interactionAssemblyFile = Assembly.LoadFrom(interactionAssemblyName);
                classObj = interactionAssemblyFile.GetType(interactionClassName, true, true);
                args = new Object[] { page };
                interactionAssembly = Activator.CreateInstance(classObj, args) as Renritor.Forms.Web.InteractionPage;
                String result = interactionAssembly.Run();
                interactionAssembly.Dispose();

                return result;
            }
            catch (System.Exception excpt)
            {
                String strMessage = String.Format(Resources.ClientAssembly, HttpUtility.HtmlEncode(interactionAssemblyName), HttpUtility.HtmlEncode(interactionClassName), HttpUtility.HtmlEncode(excpt.Message));
                page.Response.Write(strMessage);
                return "";
            }
        }

        /// <summary>
        /// 웹 서비스를 만들고 웹 페이지의 입력 대해 Map상호동작 수행한
        /// 다음 출력 결과를 웹 페이지로 팬드한다.
        /// </summary>
        public void Map(System.Web.UI.Page page)
        {
            if (IsLoggedIn == false) return;

            try
            {
                mWebClient.WebLastAction = DateTime.Now;
                PageToClient(page, mWebClient);
                mWebClient.WebMap();
                ClientToPage(mWebClient, page);
            }
            catch (System.Exception excpt)
            {
                String strMessage = String.Format(Resources.ClientRenritorWebClientErrorMap, HttpUtility.HtmlEncode(excpt.Message), HttpUtility.HtmlEncode(excpt.Source));
                page.Response.Write(strMessage);
            }
        }

        public void FileUpload(System.Web.UI.Page page)
        {
            if (IsLoggedIn == false) return;

            try
            {
                mWebClient.WebLastAction = DateTime.Now;
                PageToClient(page, mWebClient);
                mWebClient.WebFileUploaded();
                ClientToPage(mWebClient, page);
            }
            catch (System.Exception excpt)
            {
                String strMessage = String.Format(Resources.ClientRenritorWebClientErrorFileUpload, HttpUtility.HtmlEncode(excpt.Message), HttpUtility.HtmlEncode(excpt.Source));
                page.Response.Write(strMessage);
            }
        }

        /// <summary>
        /// 웹 서비스에서의 정보를 HTML 형식으로 출력한다.
        /// </summary>
        public void Info(System.Web.UI.Page page)
        {
            if (IsLoggedIn == false) return;

            HttpResponse Response = page.Response;
            // StrDup writes a line of 100 asterisks as a separator before the client information.
            Response.Write("<br>" + Microsoft.VisualBasic.Strings.StrDup(100, "*") + "<br>");
            Response.Write(mWebClient.WebClientInfo());
            Response.Write("</HTML>\n");
        }

        public object CreateInstance(Type type)
        {
            if (IsLoggedIn == false) return null;
            String typename = type.FullName;
            // The assembly path is the bin folder plus the type's assembly simple name plus
            // ".dll", so the type must come from a DLL in the bin folder. The instance is created
            // in the client domain.
            String assemblyname = BinDirectory + type.Assembly.GetName().Name + ".dll";
            return mWebClient.WebCreateInstance(assemblyname, typename);
        }

        #region 웹페이지 처리관련 코드

        /// <summary>
        /// 처리된 웹 페이지를 생성한다.
        /// </summary>
        public void Begin(System.Web.UI.Page page)
        {
            if (IsLoggedIn == false) return;

            // Begin and Finish bracket page processing: Begin pushes the page data, and Finish has
            // the client write its external code and then writes the whole page response.
            mWebClient.WebLastAction = DateTime.Now;
            PageToClient(page, mWebClient);
        }

        /// <summary>
        /// 처리된 웹 페이지에 코드를 추가한 다음 결과를 출력한다.
        /// </summary>
        public void Finish(System.Web.UI.Page page)
        {
            if (IsLoggedIn == false) return;

            mWebClient.WebExternalWriteCode();
            page.Response.Write(mWebClient.WebGetPageResponse());
        }

        #region Data exchange methods of the page and renritor web application

        private void PageToClient(System.Web.UI.Page page, Renritor.Forms.WebClient.IClient client)
        {
            try
            {
                // Earlier page data is cleared first, so values from a previous request do not
                // carry over.
                client.WebClearPageData();
                client.WebSetPageRawUrl(page.Request.RawUrl);
                foreach (string key in page.Session)
                {
                    object val = page.Session[key];

                    // Only string session values are passed; other session objects, such as this
                    // Client under "TBWeb", are skipped.
                    if (val is string)
                        client.WebSetPageSession(key, (string)val);
                }
              
                NameValueCollection rForm = page.Request.Form;
                for (int i = 0; i <= rForm.Count - 1; i++)
                {
                    String strKey = rForm.GetKey(i);
                    object objVal = rForm[i];

                    // Concatenating with "" turns a null value into an empty string.
                    client.WebSetPageForm(strKey, "" + objVal);
                }

                NameValueCollection rQuery = page.Request.QueryString;
                for (int i = 0; i <= rQuery.Count - 1; i++)
                {
                    String strKey = rQuery.GetKey(i);
                    object objVal = rQuery[i];

                    client.WebSetPageQueryString(strKey, "" + objVal);
                    // For Target=Data, the raw request body is read and passed as the query value
                    // "Value".
                    if (strKey == "Target" && objVal as String == "Data")
                    {
                        Stream stream = page.Request.InputStream;
                        StreamReader reader = new StreamReader(stream);
                        String content = reader.ReadToEnd();

                        client.WebSetPageQueryString("Value", content);
                    }
                }
            }
            catch (System.Exception excpt)
            {
                // Errors are written to the response instead of being thrown, so the calling
                // method goes on to call the client.
                String strMessage = String.Format(Resources.ClientRenritorWebServerErrorPageToClient, HttpUtility.HtmlEncode(excpt.Message), HttpUtility.HtmlEncode(excpt.Source));
                page.Response.Write(strMessage);
            }
        }

        private void ClientToPage(Renritor.Forms.WebClient.IClient client, System.Web.UI.Page page)
        {
            try
            {
                // Renritor.Forms.WebDialogs.DialogMessage의 Post Delay 퍼포먼스 개선을 위해 변경
                String resContentType = client.WebGetPageResponseContentType();
                // The content type is changed only when the client supplies one.
                if (!String.IsNullOrEmpty(resContentType))
                    page.Response.ContentType = resContentType;

                byte[] resBin = client.WebGetPageBinaryResponse();
                // A binary response takes precedence over the text response.
                if (resBin != null)
                {
                    page.Response.BinaryWrite(resBin);
                }
                else
                {
                    String res = client.WebGetPageResponse();
                    page.Response.Write(res);
                }
                
                String sessionKey = "";
                String sessionVal = "";
                // Every session pair held by the client is written back, overwriting page session
                // entries with the same key.
                for (int i = 0; i <= client.WebPageSessionCount() - 1; i++)
                {
                    client.WebGetPageSession(i, ref sessionKey, ref sessionVal);
                    page.Session[sessionKey] = sessionVal;
                }
            }
            catch (System.Exception excpt)
            {
                String strMessage = String.Format(Resources.ClientRenritorWebServerErrorClienttoPage, HttpUtility.HtmlEncode(excpt.Message), HttpUtility.HtmlEncode(excpt.Source));
                page.Response.Write(strMessage);
            }
        }

        #endregion

        public string GetSharedValue(string key)
        {
            // Unlike CreateInstance, there is no IsLoggedIn check here; it relies on mWebClient
            // being set by Login.
            return mWebClient.WebGetSharedValue(key);
        }
        public void SetSharedValue(string key, string value)
        {
            mWebClient.WebSetSharedValue(key, value);
        }

        #endregion


        /// <summary>
        /// 필요한 경우 로직을 만든다.
        /// </summary>
        public Renritor.Forms.Logic.ApplicationLogic GetLogic(Type type, string id)
        {
            if (IsLoggedIn == false)
                return null;
            string typeName = type.FullName;
            string assemblyPath = BinDirectory + type.Assembly.GetName().Name + ".dll";
            // The logic object is identified by id; UnloadLogic releases it by the same id.
            Renritor.Forms.Logic.ApplicationLogic row = mWebClient.WebGetLogic(assemblyPath, typeName, id);
            return row;
        }
        /// <summary>
        /// Unload logic using key
        /// </summary>
        public void UnloadLogic(string id)
        {
            if (IsLoggedIn == false)
                return;
            mWebClient.WebUnloadLogic(id);
        }
        /// <summary>
        /// MapGuide AppServerMachine에 설정된 SessionId를 가져와서 사용하려는 SessionId를 검증하기 위한  속성.
        /// </summary>
        public bool ValidateMGSession(String sessionTobeValidated)
        {
            string sessionMG = mWebClient.WebMgSessionId;
            // True only when both ids are non-empty and equal by ordinal comparison.
            return !String.IsNullOrEmpty(sessionMG)
                && !String.IsNullOrEmpty(sessionTobeValidated) && sessionMG == sessionTobeValidated;
        }
        /// <summary>
        /// MapGuide AppServerMachine에 설정된 MapName를 설정하기 위한 속성.
        /// Fusion 웹서버에서 MapDefinition이 변경될 경우의 변경작업을 반영할 수 있따.
        /// </summary>
        public void SetMapName(String mapName)
        {
            // Null or empty names are ignored. Otherwise the name is set both on the client and as
            // the shared value "FusionMapName".
            if (!String.IsNullOrEmpty(mapName))
            {
                mWebClient.WebMgMapName = mapName;
                mWebClient.WebSetSharedValue("FusionMapName", mapName);
            }
        }

        public string GetMapName()
        {
            return mWebClient.WebMgMapName;
        }

        public void SetLoginInfo(Forms.LoginInfo loginInfo)
        {
            // A null loginInfo is ignored.
            if (loginInfo != null)
            {
                mWebClient.WebSetLoginInfo(loginInfo);
            }
        }

        /// <summary>
        /// Static, so one lock is shared by all Client instances and guards the "TBWebClients" and
        /// "TBWorkaround" entries in application state.
        /// </summary>
        private static readonly object lockObj = new object();
    }
}
