// Stand-in for the map server's viewer web application (the AJAX and DWF viewers the site frames under
// its setting MapGuide_WebApp_Root: <root>/mapviewerajax/... and <root>/mapviewerdwf/... with SESSION and
// WEBLAYOUT). It does the viewer's part for the site and no more: reads the web layout, creates the runtime
// map of its map definition in that map server session (the definition's layers and groups) at the layout's
// initial view, or the map's extent, on the frame's size (800 x 600 pixels at 96 dpi), saves it under the
// map definition's name and answers a plain page. It runs in the site's domain, where the web tier is.
using System;
using System.Collections.Specialized;
using System.Globalization;
using System.IO;
using System.Text;
using System.Web;
using System.Xml.Linq;
using OSGeo.MapGuide;

namespace WebHost
{
    public static class Viewer
    {
        private const int Width = 800, Height = 600, Dpi = 96;

        public static Response Serve(string query)
        {
            Response response = new Response();
            NameValueCollection values = HttpUtility.ParseQueryString(query);
            string session = values["SESSION"], webLayout = values["WEBLAYOUT"];
            string page;
            if (string.IsNullOrEmpty(session) || string.IsNullOrEmpty(webLayout))
            {
                page = "<html><body>SESSION and WEBLAYOUT are needed.</body></html>";
            }
            else
            {
                MapGuideApi.MgInitializeWebTier(Path.Combine(Path.Combine(HttpRuntime.AppDomainAppPath, ".."), "webconfig.ini"));
                MgSiteConnection site = new MgSiteConnection();
                site.Open(new MgUserInformation(session));
                MgResourceService resources = (MgResourceService)site.CreateService(MgServiceType.ResourceService);
                MgResourceIdentifier layoutId = new MgResourceIdentifier(webLayout);
                MgResourceIdentifier definition = new MgResourceIdentifier(new MgWebLayout(resources, layoutId).GetMapDefinition());
                MgMap map = new MgMap();
                map.Create(resources, definition, definition.GetName());
                map.SetDisplaySize(Width, Height);
                XElement view = XDocument.Parse(resources.GetResourceContent(layoutId).ToString()).Root.Element("Map").Element("InitialView");
                if (view != null)
                {
                    map.SetViewCenterXY(Number(view, "CenterX"), Number(view, "CenterY"));
                    map.SetViewScale(Number(view, "Scale"));
                }
                else
                {
                    // The scale at which the map's extent fits the frame.
                    MgEnvelope extent = map.GetMapExtent();
                    double metersPerUnit = new MgCoordinateSystemFactory().Create(map.GetMapSRS()).ConvertCoordinateSystemUnitsToMeters(1);
                    double unitsPerPixel = Math.Max(extent.GetWidth() / Width, extent.GetHeight() / Height);
                    map.SetViewScale(unitsPerPixel * metersPerUnit * Dpi / 0.0254);
                }
                map.Save(resources);
                page = string.Format(CultureInfo.InvariantCulture, "<html><head><title>{0}</title></head><body>Map {0} at 1:{1:0} ({2} layers)</body></html>",
                    HttpUtility.HtmlEncode(map.GetName()), map.GetViewScale(), map.GetLayers().GetCount());
            }
            response.Headers.Add("Content-Type: text/html; charset=utf-8");
            response.Body = Encoding.UTF8.GetBytes(page);
            return response;
        }

        private static double Number(XElement parent, string name)
        {
            return double.Parse((string)parent.Element(name) ?? "0", CultureInfo.InvariantCulture);
        }
    }
}
