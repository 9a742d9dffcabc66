using System.IO;
using Mono.Data.Sqlite;
using Xunit;

namespace Renritor.Web.Site.Tests
{
    /// <summary>featureeditingupdate.aspx (032): the map viewer's edited geometry through 158's feature editing updater.</summary>
    public class FeatureEditingTests : IClassFixture<Site>
    {
        private const string Query = "featureeditingupdate.aspx?mapname=Wastewater&session={0}&id=1&geometry=POINT(1010%202005)&layername=Manholes";
        private readonly Site site;

        public FeatureEditingTests(Site site)
        {
            this.site = site;
        }

        [Fact]
        public void FeatureEditingUpdateAnswersWhyTheFeatureCannotBeUpdated()
        {
            Browser browser = new Browser(site.BaseUrl);
            // A request missing one of its five values answers nothing; without a signed-in session it says so.
            Assert.Equal(string.Empty, browser.Get("featureeditingupdate.aspx?mapname=Wastewater&session=s&id=1&geometry=POINT(1%202)"));
            Assert.Equal("MainSessionHasAbandoned", browser.Get(string.Format(Query, "s")));
            string session = MapPageTests.OpenMap(browser);
            // Signed in, a session without the viewer's map has no such map.
            Assert.Equal("Resource not found: Session map Wastewater", browser.Get(string.Format(Query, "s")));
        }

        [Fact]
        public void FeatureEditingUpdateWritesAManholesPointBackToItsRow()
        {
            Browser browser = new Browser(site.BaseUrl);
            string session = MapPageTests.OpenMap(browser);
            Assert.Equal(string.Empty, browser.Get(string.Format(Query, session)));
            using (SqliteConnection connection = new SqliteConnection("Data Source=" + Path.Combine(site.OutFolder, Site.Service + ".db")))
            using (SqliteCommand command = new SqliteCommand("SELECT X || ' ' || Y FROM WW_MANHOLE WHERE ID = 1", connection))
            {
                connection.Open();
                Assert.Equal("1010.0 2005.0", command.ExecuteScalar());
            }
            // A layer of another provider (the session's marker layer, an SDF feature source) is written through the feature service.
            browser.Get("urlaction.aspx?ACTION=MARK&POINTS=1050,2050&ZOOMTO=false");
            Assert.Equal(string.Empty, browser.Get("featureeditingupdate.aspx?mapname=Wastewater&session=" + session + "&id=1&geometry=POINT(1051%202051)&layername=symbolMarker"));
            Assert.Equal(new[] { "POINT (1051 2051)" }, MapPageTests.Features(session, "symbolMarker"));
        }
    }
}
