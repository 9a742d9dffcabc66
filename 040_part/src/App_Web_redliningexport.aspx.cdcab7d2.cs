/*
 * Exports the session's redlining markup from a MapGuide map as a downloadable DWF plot or KML
 * file, chosen by the "format" query value. Page_Load reads the session id and map name from the
 * Client object in session state and opens the map through a site connection. For DWF it stores a
 * session print layout and streams one plot of the current view. For KML it fetches one KML
 * document per matching redlining layer, stamps each with a short layer label, and merges them
 * into a single document whose style ids are renumbered so they stay unique. Failures that should
 * reach the user go through PopUpAlert as a browser alert.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Web.Profile;
using System.Web.Security;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using ASP;
using OSGeo.MapGuide;
using Renritor.Forms;
using Renritor.Genuine.Framework;
using Renritor.Web.App;
using System.Xml.Linq;

public class RedliningExport : BasePage, IRequiresSessionState
{
    /// <summary>
    /// These prefixes are joined to the MapGuide session id in Page_Load, so only the layers
    /// created for the current session match.
    /// </summary>
    private const string RedliningAreaLayer = "Redlining_AreaLayer";
    private const string RedliningCircleAreaLayer = "Redlining_CircleAreaLayer";
    private const string RedliningCircleLayer = "Redlining_CircleLayer";
    private const string RedliningLineStringLayer = "Redlining_LineStringLayer";
    private const string RedliningSymbolLayer = "Redlining_SymbolLayer";
    private const string RedliningTextLayer = "Redlining_TextLayer";
    protected HtmlHead Head1;
    protected HtmlInputHidden webLayoutType;
    protected HtmlForm Form1;   

    /// <summary>
    /// Typed view of the request profile; the cast yields null if the profile is of another type.
    /// </summary>
    protected new DefaultProfile Profile
    {
        get
        {
            return (Context.Profile as DefaultProfile);
        }
    }

    protected new global_asax ApplicationInstance
    {
        get
        {
            return (global_asax)Context.ApplicationInstance;
        }
    }

    /// <summary>
    /// Returns without writing anything when there is no Client in session or the map has no layer
    /// collection. Formats other than "dwf" and "kml" leave the page to render normally.
    /// </summary>
    protected void Page_Load(object sender, EventArgs e)
    {
        Client client = (Client)(Session["TBWeb"]);
        if (client == null)
        {
            return;
        }

        if (client.WebViewerType == WebViewerType.Fusion)
        {
            webLayoutType.Value = "Fusion";
        }

        // The session id both authenticates the site connection and is the suffix of every
        // redlining layer name and the session resource path.
        string sessionId = client.GetSharedValue("MgSessionId");
        MgUserInformation userInfo = new MgUserInformation(sessionId);
        MgSiteConnection siteConnection = new MgSiteConnection();
        siteConnection.Open(userInfo);
        MgResourceService resourceService = (MgResourceService)siteConnection.CreateService(MgServiceType.ResourceService);
        MgMappingService mappingService = (MgMappingService)siteConnection.CreateService(MgServiceType.MappingService);
        MgMap map = new MgMap();
        map.Open(resourceService, client.GetSharedValue("MgMapName"));
        MgLayerCollection layers = map.GetLayers();
        if (layers == null)
        {
            return;
        }

        // For example, the text layer is matched as "Redlining_TextLayer_" followed by the session
        // id; the KML loop uses these names for exact comparison.
        string textLayerName = string.Format("{0}_{1}", RedliningTextLayer, sessionId);
        string lineStringLayerName = string.Format("{0}_{1}", RedliningLineStringLayer, sessionId);
        string circleLayerName = string.Format("{0}_{1}", RedliningCircleLayer, sessionId);
        string circleAreaLayerName = string.Format("{0}_{1}", RedliningCircleAreaLayer, sessionId);
        string areaLayerName = string.Format("{0}_{1}", RedliningAreaLayer, sessionId);
        string symbolLayerName = string.Format("{0}_{1}", RedliningSymbolLayer, sessionId);
        string format = (Request.QueryString["format"]);
        switch (format)
        {
            case "dwf":
                Encoding encoding = Encoding.UTF8;
                // A minimal print layout with a white background and no logos or text, so the plot
                // carries the map only.
                byte[] printLayout = encoding.GetBytes(@"<?xml version=""1.0"" encoding=""utf-8""?>
                    <PrintLayout xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xsi:noNamespaceSchemaLocation=""PrintLayout-1.0.0.xsd"">
                        <PageProperties>
                            <BackgroundColor>
                                <Red>255</Red>
                                <Blue>255</Blue>
                                <Green>255</Green>
                            </BackgroundColor>
                        </PageProperties>
                        <LayoutProperties>
                        </LayoutProperties>
                        <CustomLogos>
                        </CustomLogos>
                        <CustomText>
                        </CustomText>
                    </PrintLayout>");
                MgByteSource printLayoutSource = new MgByteSource(printLayout, printLayout.Length);
                printLayoutSource.SetMimeType("text/xml");
                // Stored under the session repository as "<mapname>.PrintLayout", so each session
                // and map reuses and overwrites its own layout.
                MgResourceIdentifier plResourceIdentifier = new MgResourceIdentifier(string.Format("Session:{0}//{1}.PrintLayout", sessionId, map.GetName()));
                resourceService.SetResource(plResourceIdentifier, printLayoutSource.GetReader(), null);

                MgGeometryFactory workingFactory = new MgGeometryFactory();
                MgCoordinate workingCoordinate = workingFactory.CreateCoordinateXY(map.ViewCenter.Coordinate.GetX(), map.ViewCenter.Coordinate.GetY());
                // Plots the current view centre and scale onto an 11 by 8.5 inch page with zero
                // margins.
                MgByteReader dwfByteReader = mappingService.GeneratePlot(map, workingCoordinate, map.ViewScale, new MgPlotSpecification(11, 8.5f, "in", 0, 0, 0, 0), new MgLayout(plResourceIdentifier, "", "in"), new MgDwfVersion("6.01", "1.2"));
                byte[] dwfBytes = new byte[dwfByteReader.GetLength()];
                byte[] readBuffer = new byte[dwfByteReader.GetLength()];
                int index = 0;
                // Each read is copied into dwfBytes at offset index, so index always marks where
                // the next chunk starts.
                while (dwfByteReader.GetLength() > 0)
                {
                    int bytesRead = dwfByteReader.Read(readBuffer, (int)dwfByteReader.GetLength());
                    Array.Copy(readBuffer, 0, dwfBytes, index, bytesRead);
                    index += bytesRead;
                }
                Response.ContentType = "application/octet-stream";
                Response.AppendHeader("Content-Disposition",
                     "attachment; filename=" + "RedliningExportDwf.dwf");
                Response.BinaryWrite(dwfBytes);
                // Response.End stops the request here, so no page markup follows the file bytes.
                Response.End();
                break;
            case "kml":
                MgKmlService kmlService = (MgKmlService)siteConnection.CreateService(MgServiceType.KmlService);
                // isFirst stays true until a layer yields a non-empty KML document, which then
                // becomes the base that later documents merge into.
                var isFirst = true;
                var xDoc = new XDocument();
                var numberOfLayers = layers.GetCount();
                // An empty or LOCAL_CS map SRS cannot be transformed to lat/long, so the user gets
                // an alert instead of a file.
                if (string.IsNullOrEmpty(map.MapSRS) || map.MapSRS.Contains("LOCAL_CS"))
                {
                    var redliningExportalert = Resources.Resource.RedliningExportAlert;
                    PopUpAlert(redliningExportalert);
                    break;
                }
                try
                {
                    var dataExtent = map.DataExtent;
                    var factory = new MgCoordinateSystemFactory();
                    // KML expects WGS84 longitude and latitude, so the map's data extent is
                    // transformed into this system before the features are requested.
                    var dest = factory.Create("GEOGCS[\"LL84\",DATUM[\"WGS84\",SPHEROID[\"WGS84\",6378137,298.25722293287],TOWGS84[0,0,0,0,0,0,0]],PRIMEM[\"Greenwich\",0],UNIT[\"Degrees\",0.01745329252]]");
                    var src = factory.Create(map.MapSRS);
                    var transform = factory.GetTransform(src, dest);
                    var transDataExtent = transform.Transform(dataExtent);
                    for (var i = 0; i < numberOfLayers; i++)
                    {
                        var layer = layers.GetItem(i) as MgLayer;
                        if (layer == null)
                            continue;
                        // Only the six redlining layers of this session are exported; every other
                        // map layer is skipped.
                        if (string.Compare(layer.GetName(), textLayerName)==0 || string.Compare(layer.GetName(),lineStringLayerName) == 0 ||
                            string.Compare(layer.GetName(), circleLayerName) == 0 || string.Compare(layer.GetName(), circleAreaLayerName) == 0 ||
                            string.Compare(layer.GetName(), areaLayerName) == 0 || string.Compare(layer.GetName(), symbolLayerName) == 0)
                        {
                            var kmlByteReader = kmlService.GetFeaturesKml(layer, transDataExtent,
                                                                          map.GetDisplayWidth(),
                                                                          map.GetDisplayHeight(), map.GetDisplayDpi(),
                                                                          0, "KML");
                            var kmlBytes = new byte[kmlByteReader.GetLength()];
                            var tempByte = new byte[kmlByteReader.GetLength()];
                            var readIndex = 0;
                            while (kmlByteReader.GetLength() > 0)
                            {
                                var bytesRead = kmlByteReader.Read(tempByte, (int)kmlByteReader.GetLength());
                                Array.Copy(tempByte, 0, kmlBytes, readIndex, bytesRead);
                                readIndex += bytesRead;
                            }
                            var xmlstr = Encoding.UTF8.GetString(kmlBytes);
                            // If the first parsed document has no Folder it is still kept in xDoc,
                            // but isFirst remains true so the next document replaces it.
                            if (isFirst)
                            {
                                xDoc = XDocument.Parse(xmlstr);
                                if (IsEmptyDoc(xDoc))
                                    continue;
                                AddLayerName(xDoc, layer.GetName());
                                isFirst = false;
                            }
                            else
                            {
                                var tempDoc = XDocument.Parse(xmlstr);
                                if (IsEmptyDoc(tempDoc))
                                    continue;
                                AddLayerName(tempDoc, layer.GetName());
                                IntegrateDoc(xDoc, tempDoc);
                            }
                        }
                    }
                    byte[] result;
                    // With no matching layer at all, xDoc is still the empty new XDocument and the
                    // download is a single zero byte.
                    if (xDoc.Root==null)
                        result = new byte[1];
                    else
                    {
                        using (var writer = new StringWriter())
                        {
                            xDoc.Save(writer);
                            result = Encoding.Unicode.GetBytes("\uFEFF" + writer.ToString());
                        }
                    }
                    Response.ContentType = "application/octet-stream";
                    Response.AppendHeader("Content-Disposition", "attachment; filename=" + "RedliningExportKml.kml");
                    Response.BinaryWrite(result);
                    Response.End();
                }
                catch (MgCoordinateSystemTransformFailedException mgCoorSysTransException)
                {
                    var erromsg = mgCoorSysTransException.Message;
                    PopUpAlert(erromsg);
                    break;
                }
                break;
        }        
    }

    /// <summary>
    /// Treats a document as empty when it has no root, no default xmlns attribute on the root, or
    /// no Folder element in that namespace.
    /// </summary>
    private bool IsEmptyDoc(XDocument doc)
    {
        if (doc.Root == null)
            return true;
        var xmlns = doc.Root.Attribute("xmlns");
        if (xmlns == null)
            return true;
        XNamespace xn = xmlns.Value;
        return doc.Descendants(xn + "Folder").Count() == 0;
    }

    /// <summary>
    /// Replaces the CDATA text of the first Folder's name element with a short label, so each
    /// merged folder reads as Text, LineString and so on. Nothing changes when the name is not a
    /// CDATA node.
    /// </summary>
    private void AddLayerName(XDocument xDoc, string name)
    {
        if (xDoc.Root == null)
            return;
        var xmlns = xDoc.Root.Attribute("xmlns");
        if (xmlns == null)
            return;
        XNamespace xn = xmlns.Value;
        string layerName = "";
        if (name.Contains("TextLayer"))
            layerName = "Text";
        else if (name.Contains("LineStringLayer"))
            layerName = "LineString";
        else if (name.Contains("CircleLayer"))
            layerName = "Circle";
        else if (name.Contains("CircleAreaLayer"))
            layerName = "CircleArea";
        else if (name.Contains("AreaLayer"))
            layerName = "Area";
        else if (name.Contains("SymbolLayer"))
            layerName = "Symbol";
        var name1 = xDoc.Descendants(xn + "Folder").First().Element(xn + "name");
        if (name1 == null)
            return;
        var cdata = name1.Nodes().First() as XCData;
        if (cdata == null)
            return;
        cdata.Value = layerName;
    }

    /// <summary>
    /// Merges tempDoc's Style elements and its first Folder into oriDoc, renumbering style ids when
    /// oriDoc already has styles. Ids are parsed with int.Parse, so a non-numeric id or styleUrl
    /// throws.
    /// </summary>
    private void IntegrateDoc(XDocument oriDoc, XContainer tempDoc)
    {
        if (oriDoc.Root == null)
            return;
        var xmlns = oriDoc.Root.Attribute("xmlns");
        if (xmlns == null)
            return;
        XNamespace xn = xmlns.Value;
        // countofStyle is the offset added to every incoming id. For example, with three styles
        // already in oriDoc, an incoming id "1" becomes "4".
        var countofStyle = oriDoc.Descendants(xn + "Style").Count();
        var nodesCount = tempDoc.Descendants(xn + "Style").Count();
        if (nodesCount != 0)
        {
            var nodes = tempDoc.Descendants(xn + "Style");
            if (countofStyle != 0)
            {
                foreach (var node in nodes)
                {
                    var id = node.Attribute("id");
                    if (id != null)
                    {
                        id.Value = string.Format("{0}", int.Parse(id.Value) + countofStyle);
                        var last = oriDoc.Descendants(xn + "Style").Last();
                        last.AddAfterSelf(node);
                    }
                }
            }
            else
            {
                // With no existing styles there is nothing to insert after, so the first style
                // goes after oriDoc's last Folder and each later one after the newest Style. Ids
                // keep their original values here.
                var first = true;
                foreach (var node in nodes)
                {
                    if (first)
                    {
                        var last = oriDoc.Descendants(xn + "Folder").Last();
                        last.AddAfterSelf(node);
                        first = false;
                    }
                    else
                    {
                        var last = oriDoc.Descendants(xn + "Style").Last();
                        last.AddAfterSelf(node);
                    }
                }
            }
        }
        // References follow the same offset as the ids, for example "#1" becomes "#4" when
        // countofStyle is 3. They are left unchanged when no renumbering happened.
        if (countofStyle != 0 && nodesCount != 0)
        {
            var styles = tempDoc.Descendants(xn + "styleUrl");
            foreach (var style in styles)
            {
                var id = style.Value.Trim('#');
                style.Value = string.Format("#{0}", int.Parse(id) + countofStyle);
            }
        }
        // Placing the incoming folder after the last existing one keeps the layers in the order
        // they were read.
        var parent = oriDoc.Descendants(xn + "Folder").Last();
        var placemark = tempDoc.Descendants(xn + "Folder").First();
        parent.AddAfterSelf(placemark);
    }

    /// <summary>
    /// Escapes single quotes so the message stays inside the single-quoted JavaScript string. The
    /// fixed key registers at most one alert per request, and the script calls back() after the
    /// alert.
    /// </summary>
    private void PopUpAlert(string msg)
    {
        msg = msg.Replace("'", "\\'");
        if (!this.ClientScript.IsStartupScriptRegistered("RedliningExportAlert"))
        {
            StringBuilder script = new StringBuilder();
            script.AppendLine("<script type='text/javascript'>");
            script.AppendLine("\t alert('" + msg + "');");
            script.AppendLine("back();");
            script.AppendLine("</script>");
            this.ClientScript.RegisterStartupScript(this.GetType(), "RedliningExportAlert", script.ToString());
        }
    }
}
