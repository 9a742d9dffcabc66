using System.Collections.Generic;
using Xunit;

namespace Renritor.Web.Site.Tests
{
    /// <summary>
    /// urlaction.aspx's map jobs in a session signed in with the map server's map interface, the workspace open and
    /// the viewer's frame loaded: the URL-invoking service (158's plug-in, loaded at sign-in) runs the tasks, through
    /// the map logic and 133, on the runtime map the viewer made.
    /// </summary>
    public class UrlActionTests : IClassFixture<Site>
    {
        private readonly Site site;

        public UrlActionTests(Site site)
        {
            this.site = site;
        }

        private Browser OpenWorkspace()
        {
            Browser browser = new Browser(site.BaseUrl);
            LoginTests.OpenWorkspace(browser, "login.aspx?MapInterface=MapGuideWeb");
            return browser;
        }

        [Fact]
        public void ZoomByFidHighlightsTheFeaturesOnTheSessionsMap()
        {
            // Highlighting goes through the document's map logic to the map interface, which selects the features on the
            // layer of their class in the runtime map the viewer made and zooms the viewer to the window that fits them.
            Browser browser = new Browser(site.BaseUrl);
            string session = MapPageTests.OpenMap(browser);
            string answer = browser.Get("urlaction.aspx?ACTION=ZOOM&FIDS=1,2&HIGHLIGHT=true");
            Assert.Contains("2 feature(s) highlighted", answer);
            // The viewer finds the layer by the id the session's map keeps for it.
            string layer = MapPageTests.Map(session).GetLayers().GetItem("Manholes").GetObjectId();
            Assert.Contains("<Layer id=\\\"" + layer + "\\\"><Class id=\\\"Wastewater:Manhole\\\"><ID>1</ID><ID>2</ID></Class>", answer);
            Assert.Contains("MapWindow.TB_ZoomToView(1025,2000,scale,true);", answer);
            // Marking leaves out the features of a class that is no point, line or polygon (plot group 100).
            Assert.DoesNotContain("<Exception>", browser.Get("urlaction.aspx?ACTION=ZOOM&FIDS=1,100&MARK=true"));
            Assert.Equal(new[] { "POINT (1000 2000)" }, MapPageTests.Features(session, "symbolMarker"));
        }

        [Fact]
        public void ZoomByBoxZoomsTheViewerToTheBox()
        {
            Browser browser = OpenWorkspace();
            // A SCALE that is no number, without FACTOR, is refused before the tasks run.
            Assert.Contains("Exception_WrongParameterValue x SCALE", browser.Get("urlaction.aspx?ACTION=ZOOM&FIDS=1&SCALE=x"));
            // A task that fails after a highlight (the box's, in an unknown CRS, after the feature ids' task) leaves no
            // script for the next answer.
            Assert.Contains("<Exception>", browser.Get("urlaction.aspx?ACTION=ZOOM&FIDS=1&HIGHLIGHT=true&BBOX=1000,2000,1100,2100&CRS=NOSUCH"));
            string answer = browser.Get("urlaction.aspx?ACTION=ZOOM&BBOX=1000,2000,1100,2100");
            // 100 m high on the viewer's 600 pixels (96 dpi) is about 1:630.
            Assert.Contains("var scale=629.92", answer);
            Assert.Contains("MapWindow.TB_ZoomToView(1050,2050,scale,refresh);", answer);
            Assert.DoesNotContain("alert('", answer);
            Assert.DoesNotContain("highlighted", answer);
        }

        [Fact]
        public void MarkMarksAndUnmarksThePointsOnTheSymbolLayer()
        {
            Browser browser = new Browser(site.BaseUrl);
            string session = MapPageTests.OpenMap(browser);
            string answer = browser.Get("urlaction.aspx?ACTION=MARK&POINTS=1050,2050&ZOOMTO=false");
            Assert.Contains("MapWindow.TBRefreshMap();", answer);
            Assert.DoesNotContain("TB_ZoomToView", answer);
            // A single point is zoomed to with 30 m around it: about 1:189 on the viewer's 600 pixels.
            answer = browser.Get("urlaction.aspx?ACTION=MARK&POINTS=1060,2060&ZOOMTO=true");
            Assert.Contains("var scale=188.97", answer);
            Assert.Contains("MapWindow.TB_ZoomToView(1060,2060,scale,refresh);", answer);
            Assert.Equal(new[] { "POINT (1050 2050)", "POINT (1060 2060)" }, MapPageTests.Features(session, "symbolMarker"));
            // Unmarking removes the symbols within the tolerance (10 m) of the points: from 1048,2051, 1050,2050 is 2.24 m
            // away and 1055,2056 8.60 m; 1056,2058 (10.63 m) and 1040,2043 (11.31 m) lie outside the circle, though inside
            // its bounding square, and 1060,2060 (15 m) outside both.
            browser.Get("urlaction.aspx?ACTION=MARK&POINTS=1055,2056,1056,2058,1040,2043&ZOOMTO=false");
            answer = browser.Get("urlaction.aspx?ACTION=MARK&POINTS=1048,2051&MARKING=OFF&TOLERANCE=10&ZOOMTO=false");
            Assert.DoesNotContain("alert('", answer);
            Assert.Equal(new[] { "POINT (1060 2060)", "POINT (1056 2058)", "POINT (1040 2043)" }, MapPageTests.Features(session, "symbolMarker"));
            Assert.Contains("Exception_ShouldHaveParameters POINTS", browser.Get("urlaction.aspx?ACTION=MARK"));
            Assert.Contains("Exception_ShouldHaveOneOfParameters BBOX", browser.Get("urlaction.aspx?ACTION=ZOOM"));
        }

        [Fact]
        public void LoginByAddressGoesOnThroughMainAndWaitsForTheViewersMap()
        {
            Browser browser = new Browser(site.BaseUrl);
            string login = browser.Get("urlaction.aspx?ACTION=LOGIN&USER=admin&PWD=renritor&MAPSYS_USER=system&MAPSYS_PWD=system&SERVICE=" + Site.Service + "&PROJECT=Wastewater");
            // The login page posts itself back and goes on to Main, which keeps the URL-invoking assistant.
            string main = browser.Post("Login.aspx", login, new Dictionary<string, string>());
            Assert.EndsWith("/Main.aspx?Project=Wastewater", browser.Url);
            Assert.Contains("WEBLAYOUT=Library://Renritor/Wastewater.WebLayout", main);
            // Once the workspace is open, the assistant waits for the runtime map, which the viewer's frame makes.
            Assert.Equal("Fail", LoginTests.WaitForWorkspace(browser).Get("urlaction.aspx?ACTION=WAITFORMAP"));
            browser.Frame(main, "ViewerFrame");
            Assert.Equal("Success", browser.Get("urlaction.aspx?ACTION=WAITFORMAP"));
        }
    }
}
