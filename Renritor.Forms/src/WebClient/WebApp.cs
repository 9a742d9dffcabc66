/*
 * Serves one web session of the application across an application-domain boundary. Factory loads
 * the client assembly inside the session's domain, and the web site then drives the WebApp through
 * IClient. For each request, WebClearPageData empties the page data, the WebSetPage* calls fill
 * the form, query and session dictionaries, and WebExecute reads them to answer the request. The
 * site then collects the HTML, bytes, content type and outgoing session values through the
 * WebGetPage* calls. The session's Application, its logic objects keyed by id, and its shared
 * values persist between requests.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Security.Principal;
using System.Text;
using Renritor.Data.Provider;
using Renritor.Forms.Logic;

namespace Renritor.Forms.WebClient
{
    /// <summary>
    /// The product's application as one web session sees it. The web site makes it in the
    /// session's own application domain (through <see cref="Factory"/>) and talks to it across
    /// the domain: page data in, page response and session values out.
    /// </summary>
    public interface IClient
    {
        /// <summary>
        /// Nothing in this class sets it; WebClientInfo reads it.
        /// </summary>
        DateTime WebLastAction { get; set; }
        /// <summary>
        /// Read from the application's shared values under "MgSessionId"; the setter for the map
        /// name below uses the same store under "MgMapName".
        /// </summary>
        string WebMgSessionId { get; }
        string WebMgMapName { get; set; }

        /// <summary>
        /// Returns an empty string on success, or the failure's message; no exception reaches the
        /// caller.
        /// </summary>
        string WebLogin(string sid, ConnectionIdentifier identifier, string userName, string password, string loginInfo, string remoteIP,
            IPrincipal user, string browser, string mapInterface, string applicationKey, bool showSource, bool reserved);
        void WebLogOut();
        void WebSetLoginInfo(LoginInfo loginInfo);

        /// <summary>
        /// Resets every per-request value, so page data must be set after this call and before
        /// WebExecute.
        /// </summary>
        void WebClearPageData();
        void WebSetPageRawUrl(string rawUrl);
        void WebSetPageSession(string key, string value);
        void WebSetPageForm(string key, string value);
        void WebSetPageQueryString(string key, string value);

        string WebGetPageResponseContentType();
        byte[] WebGetPageBinaryResponse();
        string WebGetPageResponse();
        int WebPageSessionCount();
        /// <summary>
        /// The index runs from 0 to WebPageSessionCount() - 1; any other index makes the list
        /// throw.
        /// </summary>
        void WebGetPageSession(int index, ref string key, ref string value);
        void WebExternalWriteCode();

        /// <summary>
        /// Handles one request using the page data set since the last WebClearPageData.
        /// </summary>
        void WebExecute();
        void WebReturnToInteraction(string result);
        void WebMap();
        void WebFileUploaded();
        string WebClientInfo();

        object WebCreateInstance(string assemblyPath, string typeName);
        /// <summary>
        /// Returns the logic cached under the id, creating it on first use; WebUnloadLogic and
        /// WebLogOut dispose of it.
        /// </summary>
        ApplicationLogic WebGetLogic(string assemblyPath, string typeName, string id);
        void WebUnloadLogic(string id);

        string WebGetSharedValue(string key);
        void WebSetSharedValue(string key, string value);
    }

    /// <summary>Makes a web client inside the domain it lives in.</summary>
    public class Factory : MarshalByRefObject
    {
        /// <summary>
        /// Assembly.CreateInstance returns null when the type is not found, so that case yields
        /// null rather than an exception; a type that does not implement IClient makes the cast
        /// throw.
        /// </summary>
        public IClient Create(string assemblyPath, string typeName)
        {
            return (IClient)Assembly.LoadFrom(assemblyPath).CreateInstance(typeName);
        }

        /// <summary>
        /// A null lease means the remoting lifetime never expires, so the site's proxy keeps
        /// working for as long as the domain lives.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            return null;
        }
    }

    /// <summary>The web client: one session's <see cref="Application"/>, its page data and its logic objects.</summary>
    public partial class WebApp : MarshalByRefObject, IClient
    {
        private static readonly log4net.ILog logger = log4net.LogManager.GetLogger(typeof(WebApp));
        private readonly Application application = new Application();
        /// <summary>
        /// Logic objects keyed by the caller's id; each one is disposed when it is unloaded or at
        /// logout.
        /// </summary>
        private readonly Dictionary<string, ApplicationLogic> logics = new Dictionary<string, ApplicationLogic>();
        /// <summary>
        /// Session values sent in by the site; WebExecute reads "ExclusiveDocumentFlyInFullName"
        /// from here.
        /// </summary>
        private readonly Dictionary<string, string> pageSession = new Dictionary<string, string>();
        private readonly Dictionary<string, string> pageForm = new Dictionary<string, string>();
        private readonly Dictionary<string, string> pageQuery = new Dictionary<string, string>();
        /// <summary>
        /// Pairs handed back to the site's session; only WebMap adds to it, and only
        /// WebClearPageData empties it.
        /// </summary>
        private readonly List<KeyValuePair<string, string>> sessionOut = new List<KeyValuePair<string, string>>();
        /// <summary>
        /// The page's HTML answer, appended to by command, event, fly-in and script output, and
        /// emptied when it is read.
        /// </summary>
        private readonly StringBuilder response = new StringBuilder();
        private string rawUrl = string.Empty;
        private string sid = string.Empty;
        private string userName = string.Empty;
        private LoginInfo loginInfo;

        public override object InitializeLifetimeService()
        {
            return null;
        }

        public DateTime WebLastAction { get; set; }

        public string WebMgSessionId
        {
            get { return application.SharedValues.GetValue("MgSessionId"); }
        }

        public string WebMgMapName
        {
            get { return application.SharedValues.GetValue("MgMapName"); }
            set { application.SharedValues.SetValue("MgMapName", value); }
        }

        /// <summary>Signs the user in on the system database; an empty answer on success, else the reason.</summary>
        public string WebLogin(string sid, ConnectionIdentifier identifier, string userName, string password, string loginInfo, string remoteIP,
            IPrincipal user, string browser, string mapInterface, string applicationKey, bool showSource, bool reserved)
        {
            // If any step fails, its message is returned; steps already completed, such as the
            // login itself, are not undone here.
            try
            {
                application.Login(identifier, userName, password);
                this.sid = sid;
                this.userName = userName;
                // The same sid is what WebMap later hands back as "TBSID".
                application.SessionId = sid;
                application.SharedValues.SetValue("MapInterface", mapInterface);
                // The map server's map interface (Renritor.Map.MapGuide, from the bin folder) for the name the client gives it.
                if (string.Equals(mapInterface, "MapGuideWeb", StringComparison.OrdinalIgnoreCase))
                    application.MapInterface = (Renritor.Map.MapInterface)WebCreateInstance(AppDomain.CurrentDomain.BaseDirectory + "Renritor.Map.MapGuide.dll", "Renritor.Map.MapGuide.MapInterface");
                application.LoadApplicationPlugIns();
                logger.Info(string.Format("Web login of {0} from {1} ({2}, {3})", userName, remoteIP, browser, applicationKey));
                return string.Empty;
            }
            catch (System.Exception e)
            {
                return e.Message;
            }
        }

        public void WebLogOut()
        {
            // Each logic is disposed before the dictionary is cleared, and the application logs
            // out last.
            foreach (ApplicationLogic logic in logics.Values)
                logic.Dispose();
            logics.Clear();
            application.Logout();
        }

        public void WebSetLoginInfo(LoginInfo loginInfo)
        {
            this.loginInfo = loginInfo;
        }

        public void WebClearPageData()
        {
            pageSession.Clear();
            pageForm.Clear();
            pageQuery.Clear();
            sessionOut.Clear();
            // Setting Length to 0 empties the builder while keeping its capacity.
            response.Length = 0;
            rawUrl = string.Empty;
            responseContentType = null;
            binaryResponse = null;
            // The result is discarded; WebExternalWriteCode takes the code the same way and writes
            // it into the response.
            application.Web.TakeJavaScriptCode();
        }

        public void WebSetPageRawUrl(string rawUrl)
        {
            this.rawUrl = rawUrl;
        }

        public void WebSetPageSession(string key, string value)
        {
            // Unlike the form and query setters below, a null key is not skipped here, so the
            // dictionary throws.
            pageSession[key] = value;
        }

        public void WebSetPageForm(string key, string value)
        {
            // A null key is skipped because Dictionary throws on one.
            if (key != null)
                pageForm[key] = value;
        }

        public void WebSetPageQueryString(string key, string value)
        {
            if (key != null)
                pageQuery[key] = value;
        }

        /// <summary>
        /// Null unless a custom content event set a content type during this request.
        /// </summary>
        public string WebGetPageResponseContentType()
        {
            return responseContentType;
        }

        /// <summary>
        /// Only a custom content event sets these bytes; the value is null when none were written.
        /// </summary>
        public byte[] WebGetPageBinaryResponse()
        {
            return binaryResponse;
        }

        /// <summary>The response written so far, which it clears.</summary>
        public string WebGetPageResponse()
        {
            // The text is emptied once read, so a second call returns an empty string until more
            // is appended.
            string text = response.ToString();
            response.Length = 0;
            return text;
        }

        public int WebPageSessionCount()
        {
            return sessionOut.Count;
        }

        public void WebGetPageSession(int index, ref string key, ref string value)
        {
            key = sessionOut[index].Key;
            value = sessionOut[index].Value;
        }

        /// <summary>Adds the script code the session's logic left for the page.</summary>
        public void WebExternalWriteCode()
        {
            // Nothing is written when the code is empty; otherwise the code is wrapped in a single
            // script element.
            string code = application.Web.TakeJavaScriptCode();
            if (code.Length > 0)
                response.Append("<script type='text/javascript'>\n").Append(code).Append("\n</script>\n");
        }

        /// <summary>
        /// Runs the page's request: a script's event (EventGuid); else the command the query names (Command)
        /// in the open document, its messages going to the response; without one, the fly-in the page
        /// session names (ExclusiveDocumentFlyInFullName) shown alone for the open document.
        /// </summary>
        public void WebExecute()
        {
            // Without an open document nothing is answered. A script event takes precedence, so a
            // request that carries both EventGuid and Command runs only the event.
            if (application.Document == null || ExecuteWebEvent())
                return;
            string command;
            if (pageQuery.TryGetValue("Command", out command))
            {
                // An unknown command is ignored, writes nothing, and still returns before any
                // fly-in is shown.
                if (application.Document.Commands.Find(command) != null)
                {
                    application.Document.Commands.Execute(command);
                    // The command's own name, HTML-encoded, is the whole answer.
                    response.Append(System.Web.HttpUtility.HtmlEncode(command));
                }
                return;
            }
            string flyIn;
            // A missing or empty fly-in name leaves the response empty.
            if (pageSession.TryGetValue("ExclusiveDocumentFlyInFullName", out flyIn) && !string.IsNullOrEmpty(flyIn))
                ShowExclusiveFlyIn(flyIn);
        }

        /// <summary>The result of a page interaction the session asked for, kept for its logic.</summary>
        public void WebReturnToInteraction(string result)
        {
            // Each call overwrites the previous result stored under "INTERACTIONRESULT".
            application.SharedValues.SetValue("INTERACTIONRESULT", result);
        }

        /// <summary>A map request: hands the session's map session id back to the page session.</summary>
        public void WebMap()
        {
            // Each call adds another pair, so two calls in the same request send "TBSID" twice.
            sessionOut.Add(new KeyValuePair<string, string>("TBSID", sid));
        }

        public void WebFileUploaded()
        {
            string name;
            // The name stays null when the query has no "FileName", and the log line then ends
            // after the colon.
            pageQuery.TryGetValue("FileName", out name);
            logger.Info("File uploaded: " + name);
        }

        public string WebClientInfo()
        {
            StringBuilder sb = new StringBuilder();
            // Session values are HTML-encoded because this text is shown as HTML.
            sb.Append("Client: ").Append(System.Web.HttpUtility.HtmlEncode(sid)).Append("<br>");
            sb.Append("User: ").Append(System.Web.HttpUtility.HtmlEncode(userName)).Append("<br>");
            sb.Append("Workspace: ").Append(System.Web.HttpUtility.HtmlEncode(application.SharedValues.GetValue("TBWorkspace"))).Append("<br>");
            sb.Append("Map server session: ").Append(System.Web.HttpUtility.HtmlEncode(WebMgSessionId)).Append("<br>");
            // Format "u" writes the sortable universal pattern without converting the time to UTC.
            sb.Append("Last action: ").Append(WebLastAction.ToString("u")).Append("<br>");
            return sb.ToString();
        }

        /// <summary>A logic object of the type (constructed with the session's application).</summary>
        public object WebCreateInstance(string assemblyPath, string typeName)
        {
            // Passing true to GetType makes a missing type throw instead of returning null.
            // CreateInstance needs a public constructor that takes the application, or it throws.
            Type type = Assembly.LoadFrom(assemblyPath).GetType(typeName, true);
            return Activator.CreateInstance(type, application);
        }

        /// <summary>The logic kept under the id, made on first use.</summary>
        public ApplicationLogic WebGetLogic(string assemblyPath, string typeName, string id)
        {
            ApplicationLogic logic;
            // Once an id is cached, later calls with a different assembly or type name still
            // return the cached object.
            if (!logics.TryGetValue(id, out logic))
            {
                logic = (ApplicationLogic)WebCreateInstance(assemblyPath, typeName);
                logics[id] = logic;
            }
            return logic;
        }

        public void WebUnloadLogic(string id)
        {
            ApplicationLogic logic;
            // An unknown id is ignored.
            if (logics.TryGetValue(id, out logic))
            {
                logic.Dispose();
                logics.Remove(id);
            }
        }

        public string WebGetSharedValue(string key)
        {
            return application.SharedValues.GetValue(key);
        }

        public void WebSetSharedValue(string key, string value)
        {
            application.SharedValues.SetValue(key, value);
        }
    }
}
