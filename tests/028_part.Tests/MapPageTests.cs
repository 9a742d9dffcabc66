using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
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

        /// <summary>
        /// Signed in with the map server's map interface, the workspace open and the viewer's map made, the viewer's map list
        /// (switchmap.aspx, as the viewer's scripts ask for it) and a zoom to the network by address (a job of the map interface,
        /// which keeps the map's name for the session's pages). Answers the map server session.
        /// </summary>
        internal static string OpenMap(Browser browser)
        {
            LoginTests.OpenWorkspace(browser, "login.aspx?MapInterface=MapGuideWeb");
            string session = Regex.Match(browser.Get("Main.aspx?Project=Wastewater"), "SESSION=([^&']*)").Groups[1].Value;
            browser.Get("switchmap.aspx");
            browser.Get("urlaction.aspx?ACTION=ZOOM&BBOX=900,1900,1200,2100");
            return session;
        }

        [Fact]
        public void SnapCirclesAreDrawnOnASessionLayerAndRemoved()
        {
            Browser browser = new Browser(site.BaseUrl);
            string session = OpenMap(browser);
            string query = "ajaxprocess.aspx?SESSION=" + session + "&MAPNAME=Wastewater&OPERATION=";
            // The viewer posts the digitized points as digiInfo XML.
            Assert.Equal(string.Empty, browser.PostBody(query + "DRAWSNAPCIRCLES&SNAPRADIUS=2", "digiInfo=" + Uri.EscapeDataString("<Point><X>1000</X><Y>2000</Y></Point>")));
            // The map's plot lists the session's snap circle layer.
            Assert.Contains("Layer: snapPointLayer", browser.Get("redliningexport.aspx?format=dwf"));
            Assert.Equal(string.Empty, browser.Get(query + "REMOVESNAPCIRCLES&LAYERNAME=snapPointLayer"));
        }

        [Fact]
        public void DimensioningMakesALayerAndDrawsADimensionLine()
        {
            Browser browser = new Browser(site.BaseUrl);
            Assert.Contains("SetWebStatusMsg('ExecuteNotLogIn');", browser.Get("dimensioninginner.aspx"));
            OpenMap(browser);
            string page = browser.Get("dimensioninginner.aspx");
            Dictionary<string, string> fields = new Dictionary<string, string>
            {
                { "rblLineMarking", "DimensionLine" }, { "ckbSnap", "on" }, { "tbSnapRatio", "5" }, { "listPattern", "Solid" },
                { "listColor", "FF000000" }, { "listTextColor", "FF000000" }, { "tbTextSize", "1" }, { "btnNew", "New" }, { "dimensionInfo", "Sewer" }
            };
            page = browser.Post("dimensioninginner.aspx", page, fields);
            Assert.Contains("<option selected=\"selected\" value=\"Sewer\">Sewer</option>", page);
            fields.Remove("btnNew");
            fields["listDrawlayers"] = "Sewer";
            // The viewer's digitized line: kind, point count and the points' coordinates.
            fields["dimensionInfo"] = "LineString,2,1000,2000,1050,2000";
            Assert.Contains("SetWebStatusMsg('');", browser.Post("dimensioninginner.aspx", page, fields));
            // The line, its arrows and label on session layers of the map (as its plot lists them).
            string plot = browser.Get("redliningexport.aspx?format=dwf");
            Assert.Contains("_DimensionLine_Sewer\n", plot);
            Assert.Contains("_DimensionLine_Sewer_ArrowLayer\n", plot);
        }

        [Fact]
        public void RedliningExportWritesTheMapsPlotAndRefusesKmlOfALocalMap()
        {
            Browser browser = new Browser(site.BaseUrl);
            string page = browser.Get("redliningexport.aspx?format=kml");
            Assert.Contains("id=\"webLayoutType\"", page);
            Assert.DoesNotContain("alert(", page);
            OpenMap(browser);
            browser.Get("urlaction.aspx?ACTION=MARK&POINTS=1050,2050&ZOOMTO=false");
            string plot = browser.Get("redliningexport.aspx?format=dwf");
            Assert.StartsWith("(DWF V6.01)", plot);
            Assert.Contains("Layer: symbolMarker", plot);
            Assert.Contains("Map: Wastewater (Library://Renritor/Wastewater.MapDefinition)", plot);
            Assert.Contains("Layer: Manholes", plot);
            // KML is in longitude and latitude: a map of a local coordinate system is not exported.
            Assert.Contains("alert('RedliningExportAlert');", browser.Get("redliningexport.aspx?format=kml"));
        }
    }
}
