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
            using (SqliteConnection connection = new SqliteConnection("Data Source=" + Path.Combine(site.OutFolder, Site.Service + ".db")))
            {
                connection.Open();
                // MH-105, a manhole no pipe ends at, moved from 1260.5,2155.25 to 1266.25,2149.5; MH-106, whose cover level and
                // depth were typed as text that is no number (SQLite keeps it as text in its REAL columns).
                new SqliteCommand("INSERT INTO WW_MANHOLE (ID, NAME, X, Y, COVER_LEVEL, DEPTH, GEOM) VALUES (105, 'MH-105', 1260.5, 2155.25, NULL, NULL, 'POINT (1260.5 2155.25)'),"
                    + " (106, 'MH-106', 1300, 2200, '412,30', '', 'POINT (1300 2200)')", connection).ExecuteNonQuery();
                string session = MapPageTests.OpenMap(browser);
                Assert.Equal(string.Empty, browser.Get("featureeditingupdate.aspx?mapname=Wastewater&session=" + session + "&id=105&geometry=POINT(1266.25%202149.5)&layername=Manholes"));
                Assert.Equal("1266.25|2149.5|POINT (1266.25 2149.5)", new SqliteCommand("SELECT X || '|' || Y || '|' || GEOM FROM WW_MANHOLE WHERE ID = 105", connection).ExecuteScalar());
                // The map finds it at its new place (MH-106's text read as its row holds it): a dimension line's end near it
                // snaps to it, one near its old place stays where it was drawn.
                string layer = MapPageTests.DrawDimensionLine(browser, session, "1262,2156,1265,2150");
                Assert.Equal(new[] { "LINESTRING (1262 2156, 1266.25 2149.5)" }, MapPageTests.Features(session, layer));
                Assert.Contains("MapWindow.TB_ZoomToView(1300,2200,", browser.Get("urlaction.aspx?ACTION=ZOOM&FIDS=106&HIGHLIGHT=true"));
                // Moved to a national-grid place, it is zoomed to at the place its row holds (SQLite's REAL is an 8-byte float).
                browser.Get("featureeditingupdate.aspx?mapname=Wastewater&session=" + session + "&id=105&geometry=POINT(3512345.37%205401234.63)&layername=Manholes");
                Assert.Contains("MapWindow.TB_ZoomToView(3512345.37,5401234.63,", browser.Get("urlaction.aspx?ACTION=ZOOM&FIDS=105&HIGHLIGHT=true"));
                // A layer of another provider (the session's marker layer, an SDF feature source) is written through the feature service.
                browser.Get("urlaction.aspx?ACTION=MARK&POINTS=1050,2050&ZOOMTO=false");
                Assert.Equal(string.Empty, browser.Get("featureeditingupdate.aspx?mapname=Wastewater&session=" + session + "&id=1&geometry=POINT(1051%202051)&layername=symbolMarker"));
                Assert.Equal(new[] { "POINT (1051 2051)" }, MapPageTests.Features(session, "symbolMarker"));
            }
        }
    }
}
