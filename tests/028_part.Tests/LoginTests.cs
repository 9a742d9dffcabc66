/*
 * Tests of the sign-in path, each using a fresh Browser against the shared Site fixture. SignIn,
 * OpenWorkspace and WaitForWorkspace are also the helpers that other test classes use to reach a
 * signed-in or open state. They must run in order: sign in, load Main's viewer frame, then poll
 * the workspace status until it answers success. The log-out tests compare the info page's client
 * count before log-out and after a second client signs in, so equal counts show that the first
 * client was let go.
 */
using System.Collections.Generic;
using Xunit;

namespace Renritor.Web.Site.Tests
{
    /// <summary>The site's sign-in path: login.aspx, OpenProject.aspx, Main.aspx with LoadTBWebJS.aspx and map.aspx, Logout.aspx.</summary>
    public class LoginTests : IClassFixture<Site>
    {
        /// <summary>
        /// The class fixture shared by every test here, giving BaseUrl and OutFolder.
        /// </summary>
        private readonly Site site;

        public LoginTests(Site site)
        {
            this.site = site;
        }

        /// <summary>
        /// Fetches the page first, so the post is built from that page's markup together with the
        /// typed fields. The answer is the page where the post lands, and browser.Url tells which
        /// page that was. A caller can pass a page with a query, as OpenMap does with
        /// MapInterface=MapGuideWeb.
        /// </summary>
        internal static string SignIn(Browser browser, string password, string page = "login.aspx")
        {
            string login = browser.Get(page);
            return browser.Post(page, login, new Dictionary<string, string>
            {
                { "Txt_Username", "admin" }, { "Txt_Password", password },
                { "Txt_SystemUser", "system" }, { "Txt_SystemPassword", "system" }, { "Txt_ServiceName", Site.Service },
                { "ButtonLogin", "OK" }
            });
        }

        [Fact]
        public void SignsInOpensTheWorkspaceInTheMapViewerAndLogsOut()
        {
            Browser browser = new Browser(site.BaseUrl);
            // "renritor" is the admin password that works here; the wrong-password test posts
            // "wrong".
            string open = SignIn(browser, "renritor");
            Assert.EndsWith("/OpenProject.aspx", browser.Url);
            // Only workspaces with a web layout are offered.
            Assert.Contains("Wastewater</a>", open);
            Assert.DoesNotContain("Overview</a>", open);

            // The post is built from OpenProject's markup, choosing the Wastewater workspace.
            string main = browser.Post("OpenProject.aspx", open, new Dictionary<string, string> { { "selectedWorkspace", "Wastewater" }, { "ButtonOpen", "Open" } });
            Assert.EndsWith("/Main.aspx?Project=Wastewater", browser.Url);
            Assert.Contains("mapviewerajax/renritor.aspx?LOCALE=en&SESSION=", main);
            Assert.Contains("WEBLAYOUT=Library://Renritor/Wastewater.WebLayout&MapInterface=MapGuide", main);
            Assert.Contains("<frame src='LoadTBWebJS.aspx?AppName=LoadTBWebJS'", main);
            Assert.Contains("id=\"IsAJAXViewer\" type=\"hidden\" value=\"true\"", browser.Get("LoadTBWebJS.aspx?AppName=LoadTBWebJS"));

            // Takes the digits directly before InfoTBClientsInMemory, for example
            // "3InfoTBClientsInMemory". The whole matched text is compared later, so equality
            // means the same count.
            string clients = System.Text.RegularExpressions.Regex.Match(browser.Get("info.aspx"), @"\d+InfoTBClientsInMemory").Value;
            browser.Get("Logout.aspx");
            // Once logged out, the old session's Main page answers MainSessionHasAbandoned.
            Assert.Contains("MainSessionHasAbandoned", browser.Get("Main.aspx?Project=Wastewater"));
            // The client is let go at log-out: after a new sign-in as many clients are in memory as before.
            Browser next = new Browser(site.BaseUrl);
            SignIn(next, "renritor");
            Assert.Equal(clients, System.Text.RegularExpressions.Regex.Match(next.Get("info.aspx"), @"\d+InfoTBClientsInMemory").Value);
        }

        [Fact]
        public void InfoShowsTheSignedInClients()
        {
            Browser browser = new Browser(site.BaseUrl);
            SignIn(browser, "renritor");
            // The browser loads Main's frames: the viewer's makes the session's runtime map.
            browser.Frame(browser.Get("Main.aspx?Project=Wastewater"), "ViewerFrame");
            string info = browser.Get("info.aspx");
            Assert.Contains("User: admin<br>Workspace: Wastewater<br>", info);
            Assert.Contains("InfoTBClientsInMemory", info);
        }

        [Fact]
        public void WorkspaceOpenStatusAnswersNotSignedInThenNotOpen()
        {
            Browser browser = new Browser(site.BaseUrl);
            Assert.Equal("ExecuteNotLogIn", browser.Get("workspaceopenstatus.aspx"));
            SignIn(browser, "renritor");
            // Signed in but with no viewer frame loaded, the workspace has not been opened, so the
            // status is fail rather than success.
            Assert.Equal("fail", browser.Get("workspaceopenstatus.aspx"));
            Assert.Contains(">DocumentLoadLabel</span>", browser.Get("waitdocument.aspx"));
        }

        [Fact]
        public void ErrorLogWritesThePostedClientErrorToTheLog()
        {
            Browser browser = new Browser(site.BaseUrl);
            string error = "TypeError: " + System.Guid.NewGuid();
            // The Time query value and the posted body both end up in the log entry.
            browser.PostBody("errorlog.aspx?Time=now", error);
            string log = System.IO.File.ReadAllText(System.IO.Path.Combine(site.OutFolder, "renritor-web.log"));
            // The entry's lines are Time, an empty ErrorCode, then the posted text. The new GUID
            // stops an entry from an earlier run from matching.
            Assert.Contains("Time:now" + System.Environment.NewLine + "ErrorCode:" + System.Environment.NewLine + error, log);
        }

        [Fact]
        public void ActivateDocumentWantsTheDocumentParameter()
        {
            Browser browser = new Browser(site.BaseUrl);
            SignIn(browser, "renritor");
            // Signed in, but without a document parameter, the page answers the exception name.
            Assert.Equal("Exception_NoDocumentGUID", browser.Get("activatedocument.aspx"));
        }

        [Fact]
        public void UrlActionWaitsForTheMapAndLogsOut()
        {
            Browser browser = new Browser(site.BaseUrl);
            // WAITFORMAP answers Success even before anyone signs in.
            Assert.Equal("Success", browser.Get("urlaction.aspx?ACTION=WAITFORMAP"));
            SignIn(browser, "renritor");
            string clients = System.Text.RegularExpressions.Regex.Match(browser.Get("info.aspx"), @"\d+InfoTBClientsInMemory").Value;
            string logout = browser.Get("urlaction.aspx?ACTION=LOGOUT");
            // The LOGOUT action answers a script that sends the main window back to the login
            // page, and after it the session counts as not signed in.
            Assert.Contains("MainWindow.location = 'Login.aspx';", logout);
            Assert.Equal("ExecuteNotLogIn", browser.Get("workspaceopenstatus.aspx"));
            // The client is let go here too: after a new sign-in as many clients are in memory as before.
            Browser next = new Browser(site.BaseUrl);
            SignIn(next, "renritor");
            Assert.Equal(clients, System.Text.RegularExpressions.Regex.Match(next.Get("info.aspx"), @"\d+InfoTBClientsInMemory").Value);
        }

        [Fact]
        public void UploadFileToServerSavesThePostedFile()
        {
            Browser browser = new Browser(site.BaseUrl);
            SignIn(browser, "renritor");
            string target = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "028-upload.txt");
            // Removes any file left by an earlier run, so the later read can only see this post's
            // content.
            System.IO.File.Delete(target);
            string page = "uploadfiletosvr.aspx?ServerFileName=" + System.Uri.EscapeDataString(target);
            string form = browser.Get(page);
            // Posts the form as a file upload, with FileInput carrying points.txt and its text.
            string answer = browser.PostFile(page, form, new Dictionary<string, string> { { "ButtonUpload", "Upload" } }, "FileInput", "points.txt", "1,1000,2000");
            Assert.Contains(">FileUploadSuccess</span>", answer);
            Assert.Equal("1,1000,2000", System.IO.File.ReadAllText(target));
            // A name outside the server's temporary folder is not written.
            string outside = System.IO.Path.Combine(site.OutFolder, "028-upload.txt");
            page = "uploadfiletosvr.aspx?ServerFileName=" + System.Uri.EscapeDataString(outside);
            answer = browser.PostFile(page, browser.Get(page), new Dictionary<string, string> { { "ButtonUpload", "Upload" } }, "FileInput", "points.txt", "1,1000,2000");
            Assert.Contains(">FileUploadError", answer);
            Assert.False(System.IO.File.Exists(outside));
        }

        [Fact]
        public void ImageResourcesServesTheProductPicturesAndBlankForOthers()
        {
            Browser browser = new Browser(site.BaseUrl);
            string type;
            // GetBytes reports the answer's content type through its out parameter.
            using (System.Drawing.Image image = System.Drawing.Image.FromStream(new System.IO.MemoryStream(browser.GetBytes("Pics/Workspace.gif", out type))))
            {
                Assert.Equal("image/gif", type);
                // The product picture is 16 pixels wide, while an unknown path answers a 1-pixel
                // PNG.
                Assert.Equal(16, image.Width);
            }
            using (System.Drawing.Image image = System.Drawing.Image.FromStream(new System.IO.MemoryStream(browser.GetBytes("other/none.png", out type))))
            {
                Assert.Equal("image/png", type);
                Assert.Equal(1, image.Width);
            }
        }

        /// <summary>
        /// Loads the viewer frame before waiting, because the workspace status only turns to
        /// success once opening has started. The page parameter is passed through to SignIn.
        /// </summary>
        internal static void OpenWorkspace(Browser browser, string page = "login.aspx")
        {
            SignIn(browser, "renritor", page);
            // The browser loads Main's frames: the viewer's makes the session's runtime map.
            browser.Frame(browser.Get("Main.aspx?Project=Wastewater"), "ViewerFrame");
            WaitForWorkspace(browser);
        }

        /// <summary>
        /// Polls every 100 ms for at most 1800 tries, about three minutes, stopping at the first
        /// answer other than fail. Any answer but success, ExecuteNotLogIn for example, fails the
        /// test. The same browser is returned.
        /// </summary>
        internal static Browser WaitForWorkspace(Browser browser)
        {
            // The first request starts opening the workspace (with its document plug-in) and waits on WorkspaceOpenStatus.
            Assert.Contains("WorkspaceOpenAJAXRequest('/appext/WorkspaceOpenStatus.aspx'", browser.Get("Redlining.aspx"));
            // Starting at fail makes the loop poll at least once.
            string status = "fail";
            for (int i = 0; i < 1800 && status == "fail"; i++)
            {
                System.Threading.Thread.Sleep(100);
                status = browser.Get("workspaceopenstatus.aspx");
            }
            Assert.Equal("success", status);
            return browser;
        }

        [Fact]
        public void RedliningWaitsForTheWorkspaceToOpenThenShowsItsFrame()
        {
            Browser browser = new Browser(site.BaseUrl);
            Assert.Equal("ExecuteNotLogIn", browser.Get("Redlining.aspx"));
            OpenWorkspace(browser);
            // With the workspace open, Redlining serves its frame instead of the waiting script.
            Assert.Contains("<frame src=\"RedliningInner.aspx\"", browser.Get("Redlining.aspx"));
        }

        [Fact]
        public void SwitchMapListsTheDisplayModelsAndTheirMaps()
        {
            Browser browser = new Browser(site.BaseUrl);
            OpenWorkspace(browser);
            string maps = browser.Get("switchmap.aspx");
            // Line endings are made LF so that the multi-line expectation matches whichever
            // endings the page writes. The value 1,1 picks a display model and its map.
            Assert.Contains("ComboItemValue : '1,1',\n\tMapName : 'Wastewater',\n\tMapDefinition : 'Library://Renritor/Wastewater.MapDefinition'", maps.Replace("\r\n", "\n"));
            Assert.Contains("minX: 900,", maps);
            // A display model map that does not exist answers the exception name in quotes, as a
            // script value.
            Assert.Equal("'Exception_NoDisplayModelMap'", browser.Get("switchmap.aspx?ACTION=SWITCHMAP&DISPLAYMODELMAP=9,9"));
        }

        [Fact]
        public void SwitchMapSwitchesToAnotherDisplayModelsMap()
        {
            Browser browser = new Browser(site.BaseUrl);
            MapPageTests.OpenMap(browser);
            // 2,1 picks the Overview display model's map.
            string map = browser.Get("switchmap.aspx?ACTION=SWITCHMAP&DISPLAYMODELMAP=2,1").Replace("\r\n", "\n");
            Assert.Contains("DisplayModel : 'Overview',", map);
            Assert.Contains("MapDefinition : 'Library://Renritor/Overview.MapDefinition',", map);
            Assert.Contains("IsDefault: true,", map);
            // The session's map is the other one now.
            Assert.Contains("Map: MapOverview0 (Library://Renritor/Overview.MapDefinition)", browser.Get("redliningexport.aspx?format=dwf"));
        }

        [Fact]
        public void AWrongPasswordStaysOnTheLoginPageWithTheReason()
        {
            Browser browser = new Browser(site.BaseUrl);
            string page = SignIn(browser, "wrong");
            // A failed sign-in stays on login.aspx, and the page gives the reason along with the
            // user name.
            Assert.EndsWith("/login.aspx", browser.Url);
            Assert.Contains("Unknown user name or wrong password: admin", page);
        }
    }
}
