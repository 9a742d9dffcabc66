using System;
using System.Collections.Generic;
using System.IO;
using System.Text.RegularExpressions;
using System.Xml.Linq;
using OSGeo.MapGuide;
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

        /// <summary>The session's map as the site saved it, opened through the map server's API.</summary>
        internal static MgMap Map(string session)
        {
            MgSiteConnection connection = new MgSiteConnection();
            connection.Open(new MgUserInformation(session));
            MgMap map = new MgMap();
            map.Open((MgResourceService)connection.CreateService(MgServiceType.ResourceService), "Wastewater");
            return map;
        }

        /// <summary>The features of a layer of the session's map as WKT.</summary>
        internal static string[] Features(string session, string layerName)
        {
            MgLayerBase layer = Map(session).GetLayers().GetItem(layerName);
            MgFeatureReader reader = layer.SelectFeatures(new MgFeatureQueryOptions());
            List<string> features = new List<string>();
            while (reader.ReadNext())
                features.Add(new MgWktReaderWriter().Write(new MgAgfReaderWriter().Read(reader.GetGeometry(layer.GetFeatureGeometryName()))));
            return features.ToArray();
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
            string session = OpenMap(browser);
            // The viewer's digitized line, each end within the snap radius (5 m) of a manhole of the map's Manholes layer
            // (MH-001 at 1000,2000, MH-002 at 1050,2000).
            string layer = DrawDimensionLine(browser, session, "1002,2001,1048,1999");
            // The line, snapped onto the manholes, its arrows and label on session layers of the map.
            Assert.Equal(new[] { "LINESTRING (1000 2000, 1050 2000)" }, Features(session, layer));
            string[] arrows = Features(session, layer + "_ArrowLayer");
            Assert.Equal(2, arrows.Length);
            Assert.Contains(", 1050 2000, ", arrows[0]);
            Assert.Contains(", 1000 2000, ", arrows[1]);
            Assert.Equal(new[] { "POINT (1025 2000.5)" }, Features(session, layer + "_LabelLayer"));
        }

        /// <summary>
        /// A dimension line digitized in the viewer (dimensionInfo: kind, point count and the points' coordinates) drawn by
        /// dimensioninginner.aspx on a new layer Sewer, snapping on (5 m) as the page has it: the line's layer.
        /// </summary>
        internal static string DrawDimensionLine(Browser browser, string session, string points)
        {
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
            fields["dimensionInfo"] = "LineString,2," + points;
            Assert.Contains("SetWebStatusMsg('');", browser.Post("dimensioninginner.aspx", page, fields));
            return "Dimensioning_" + session + "_DimensionLine_Sewer";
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

        /// <summary>
        /// The session's map in UTM zone 32 north (the viewer's map of a session web layout) with a redlining line layer of the
        /// session, made through the map server's API as the redlining page (not in this code base) makes it: its KML.
        /// </summary>
        [Fact]
        public void RedliningExportWritesTheSessionsRedliningLayersAsKmlInLongitudeAndLatitude()
        {
            Browser browser = new Browser(site.BaseUrl);
            string session = OpenMap(browser);
            MgSiteConnection connection = new MgSiteConnection();
            connection.Open(new MgUserInformation(session));
            MgResourceService resources = (MgResourceService)connection.CreateService(MgServiceType.ResourceService);
            string utm = new MgCoordinateSystemFactory().ConvertCoordinateSystemCodeToWkt("UTM84-32N");
            string prefix = "Session:" + session + "//";
            Put(resources, prefix + "Wastewater.MapDefinition", "<MapDefinition><Name>Wastewater</Name><CoordinateSystem>" + utm
                + "</CoordinateSystem><Extents><MinX>500000</MinX><MaxX>501000</MaxX><MinY>5000000</MinY><MaxY>5001000</MaxY></Extents></MapDefinition>");
            Put(resources, prefix + "Redlining.WebLayout", "<WebLayout><Map><ResourceId>" + prefix + "Wastewater.MapDefinition</ResourceId></Map></WebLayout>");
            browser.Get(new Uri(new Uri(site.BaseUrl), "/mapguide/mapviewerajax/?SESSION=" + session + "&WEBLAYOUT=" + Uri.EscapeDataString(prefix + "Redlining.WebLayout")).ToString());

            string layerName = "Redlining_LineStringLayer_" + session;
            MgClassDefinition line = new MgClassDefinition();
            line.SetName("Line");
            MgDataPropertyDefinition id = new MgDataPropertyDefinition("ID");
            id.SetDataType(MgPropertyType.Int32);
            id.SetAutoGeneration(true);
            line.GetProperties().Add(id);
            line.GetIdentityProperties().Add(id);
            MgGeometricPropertyDefinition geometry = new MgGeometricPropertyDefinition("Geometry");
            geometry.SetGeometryTypes(MgFeatureGeometricType.Curve);
            geometry.SetSpatialContextAssociation("UTM84-32N");
            line.GetProperties().Add(geometry);
            line.SetDefaultGeometryPropertyName("Geometry");
            MgFeatureSchema schema = new MgFeatureSchema("Redlining", "");
            schema.GetClasses().Add(line);
            MgFeatureService features = (MgFeatureService)connection.CreateService(MgServiceType.FeatureService);
            MgResourceIdentifier source = new MgResourceIdentifier(prefix + layerName + ".FeatureSource");
            features.CreateFeatureSource(source, new MgCreateSdfParams("UTM84-32N", utm, schema));
            MgPropertyCollection row = new MgPropertyCollection();
            row.Add(new MgGeometryProperty("Geometry", new MgAgfReaderWriter().Write(new MgWktReaderWriter().Read("LINESTRING (500000 5000000, 500500 5000500)"))));
            MgFeatureCommandCollection commands = new MgFeatureCommandCollection();
            commands.Add(new MgInsertFeatures("Line", row));
            features.UpdateFeatures(source, commands, false);
            Put(resources, prefix + layerName + ".LayerDefinition", "<LayerDefinition><VectorLayerDefinition><ResourceId>" + source
                + "</ResourceId><FeatureName>Redlining:Line</FeatureName><Geometry>Geometry</Geometry></VectorLayerDefinition></LayerDefinition>");
            MgMap map = new MgMap();
            map.Open(resources, "Wastewater");
            MgLayer layer = new MgLayer(new MgResourceIdentifier(prefix + layerName + ".LayerDefinition"), resources);
            layer.SetName(layerName);
            map.GetLayers().Add(layer);
            map.Save(resources);

            // The file as an XML reader reads it: its bytes agree with its declaration.
            string type;
            string kml = XDocument.Load(new MemoryStream(browser.GetBytes("redliningexport.aspx?format=kml", out type))).ToString();
            Assert.Contains("<name><![CDATA[LineString]]></name>", kml);
            // The line from the zone's central meridian (9 degrees east) at 45.15 degrees north, half a kilometre to the north-east.
            Match coordinates = Regex.Match(kml, @"<LineString>\s*<coordinates>9,45\.15\d* 9\.006\d*,45\.15\d*</coordinates>");
            Assert.True(coordinates.Success, kml);
        }

        private static void Put(MgResourceService resources, string id, string content)
        {
            resources.SetResource(new MgResourceIdentifier(id), new MgByteReader(content, MgMimeType.Xml), null);
        }
    }
}
