using Xunit;

namespace Renritor.Web.Site.Tests
{
    /// <summary>The map helper pages: ajaxprocess.aspx (030), dimensioninginner.aspx (031) and redliningexport.aspx (040).</summary>
    public class MapPageTests : IClassFixture<Site>
    {
        private readonly Site site;

        public MapPageTests(Site site)
        {
            this.site = site;
        }

        [Fact]
        public void AjaxProcessAnswersTheSessionTimeout()
        {
            Browser browser = new Browser(site.BaseUrl);
            Assert.Equal("20", browser.Get("ajaxprocess.aspx?OPERATION=GETSESSIONTIMEOUT"));
            // An operation it does not know answers nothing.
            Assert.Equal(string.Empty, browser.Get("ajaxprocess.aspx?OPERATION=NONE"));
        }

        [Fact]
        public void DimensioningTellsTheCommandLineWhyItCannotWork()
        {
            Browser browser = new Browser(site.BaseUrl);
            Assert.Contains("SetWebStatusMsg('ExecuteNotLogIn');", browser.Get("dimensioninginner.aspx"));
            LoginTests.OpenWorkspace(browser);
            // Signed in, it opens the session's runtime map, which only the map viewer makes.
            Assert.Contains("SetWebStatusMsg('Resource not found: Session map Wastewater');", browser.Get("dimensioninginner.aspx"));
        }

        [Fact]
        public void RedliningExportWithoutASignedInSessionShowsItsEmptyForm()
        {
            Browser browser = new Browser(site.BaseUrl);
            string page = browser.Get("redliningexport.aspx?format=kml");
            Assert.Contains("id=\"webLayoutType\"", page);
            Assert.DoesNotContain("alert(", page);
        }
    }
}
