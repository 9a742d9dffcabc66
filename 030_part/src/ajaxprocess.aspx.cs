/*
 * Handles Ajax requests routed by the OPERATION query parameter: drawing snap circles around
 * digitized points, removing them, or returning the session timeout. The draw and remove
 * operations open a MapGuide site connection with the SESSION id, load the runtime map named by
 * MAPNAME, change it and save it back. Circles are stored in a session-scoped SDF feature source
 * and in a layer named "snapPointLayer". That layer is built from the SnapCircle.xml template the
 * first time it is needed. Each circle is inserted as a closed curve made of two arcs.
 */
using System;
using System.Text;
using System.Xml;
using System.Globalization;
using OSGeo.MapGuide;
using System.IO;
using Renritor.Web;

/// <summary>
/// This page is used as a helper for work in Ajax environment. 
/// </summary>     
public class AjaxProcess : BasePage, System.Web.SessionState.IRequiresSessionState
{
    /// <summary>
    /// Well-known-text definition of a local, non-earth coordinate system in meters. GetMapSRS
    /// falls back to it when the map has no SRS of its own.
    /// </summary>
    private const string DEFAULT_MAP_SRS = "LOCAL_CS[\"Non-Earth (Meter)\",LOCAL_DATUM[\"Local Datum\",0],UNIT[\"Meter\", 1],AXIS[\"X\",EAST],AXIS[\"Y\",NORTH]]";

    #region Properties

    /// <summary>
    /// Gets the Web user Profile, strongly typed
    /// </summary>
    protected System.Web.Profile.DefaultProfile Profile
    {
        // Casts the context profile to the default profile type; the cast throws if the profile is
        // of another type.
        get { return (System.Web.Profile.DefaultProfile)Context.Profile; }
    }

    /// <summary>
    /// Gets the application instance, strongly typed
    /// </summary>
    protected ASP.global_asax ApplicationInstance
    {
        // Casts the running application object to the type generated from global.asax.
        get { return (ASP.global_asax)Context.ApplicationInstance; }
    }

    #endregion

    /// <summary>
    /// Returns the map's SRS, or DEFAULT_MAP_SRS when the map's SRS is null or empty. Both layer
    /// creation and radius conversion rely on this, so the two always agree on the coordinate
    /// system.
    /// </summary>
    private static string GetMapSRS(MgMapBase map)
    {
        string srs = map.MapSRS;
        if (!string.IsNullOrEmpty(srs))
        {
            return srs;
        }
        else
        {
            return DEFAULT_MAP_SRS;
        }
    }

    protected void Page_Load(object sender, System.EventArgs e)
    {
        if (!IsPostBack)
        {
            try
            {
                string operation = Request.QueryString["OPERATION"];
                // Upper-casing makes operation matching case-insensitive, so "drawSnapCircles" is
                // accepted. A missing operation becomes empty, which matches no branch, and the
                // response is then left empty.
                operation = (string.IsNullOrEmpty(operation)) ? string.Empty : operation.ToUpper();

                string sessionID = Request.QueryString["SESSION"];
                string mapName = Request.QueryString["MAPNAME"];

                if (operation == "DRAWSNAPCIRCLES")
                {
                    String digiInfo = Request.Form["digiInfo"];
                    // Parsing with the invariant culture means the radius must use a dot as the
                    // decimal separator, for example "2.5". A missing or malformed value throws,
                    // and the general catch below rethrows it.
                    Double radius = Double.Parse(Request.QueryString["SNAPRADIUS"], CultureInfo.InvariantCulture);

                    if (sessionID != "")
                    {
                        DrawSnapCircles(sessionID, mapName, digiInfo, radius);
                    }
                }
                else if (operation == "REMOVESNAPCIRCLES")
                {
                    string layerName = Request.QueryString["LAYERNAME"];
                    if (sessionID != "")
                    {
                        RemoveSnapCircles(sessionID, mapName, layerName);
                    }
                }
                else if (operation == "GETSESSIONTIMEOUT")
                {
                    this.GetSessionTimeout();
                }
            }
            catch (MgInvalidCoordinateSystemException ex)
            {
                // A map coordinate system that cannot be built is reported to the client as plain
                // response text, not as an error status.
                string msg = string.Format(Resources.Resource.PleaseSpecifyCoordinateSystem, ex.GetExceptionMessage());
                Response.Write(msg);
            }
            catch (System.Exception ex)
            {
                throw ex;
            }
        }
    }

    private void GetSessionTimeout()
    {
        Response.ContentType = "text/plain";
        // Writes the session timeout, which ASP.NET keeps in minutes, as the whole plain-text
        // body.
        Response.Write(this.Session.Timeout);
    }

    private MgLayer CreateSnapCircleLayer(MgResourceService resourceService, MgFeatureService featureService, MgMap map, string layerName)
    {
        // The feature source is stored in the session repository under the layer's name.
        // InsertCircle and RemoveSnapCircles rebuild this same identifier to find the data.
        MgResourceIdentifier featureSourceId = new MgResourceIdentifier("Session:" + map.GetSessionId() + "//" + layerName + ".FeatureSource");
        MgCoordinateSystemFactory coordinateSystemFactory = new MgCoordinateSystemFactory();

        string mapSRS = GetMapSRS(map);
        MgCoordinateSystem coordinateSystem = coordinateSystemFactory.Create(mapSRS);

        MgClassDefinition sdfClass = new MgClassDefinition();
        sdfClass.SetName(layerName);

        MgPropertyDefinitionCollection classProperties = sdfClass.GetProperties();
        MgDataPropertyDefinition idProperty = new MgDataPropertyDefinition("ID");
        idProperty.SetDataType(MgPropertyType.Int32);
        idProperty.SetReadOnly(true);
        idProperty.SetNullable(false);
        idProperty.SetAutoGeneration(true);
        classProperties.Add(idProperty);

        MgGeometricPropertyDefinition geomProp = new MgGeometricPropertyDefinition("Location");
        // Lets the Location property hold curves and solids, so the two-arc curve strings from
        // InsertCircle can be stored in it.
        geomProp.SetGeometryTypes(MgFeatureGeometricType.Curve | MgFeatureGeometricType.Solid);
        geomProp.SetHasElevation(false);
        geomProp.SetHasMeasure(false);
        geomProp.SetReadOnly(false);
        // Ties the geometry to the spatial context named by the map's coordinate-system code,
        // which is also passed to the SDF parameters below.
        geomProp.SetSpatialContextAssociation(coordinateSystem.CsCode);
        classProperties.Add(geomProp);

        MgPropertyDefinitionCollection idProperties = sdfClass.GetIdentityProperties();
        idProperties.Add(idProperty);
        sdfClass.SetDefaultGeometryPropertyName("Location");

        MgFeatureSchema sdfSchema = new MgFeatureSchema();
        sdfSchema.SetName(layerName + "Schema");
        sdfSchema.GetClasses().Add(sdfClass);

        MgCreateSdfParams createSdfParams = new MgCreateSdfParams(coordinateSystem.CsCode, mapSRS, sdfSchema);
        featureService.CreateFeatureSource(featureSourceId, createSdfParams);

        XmlDocument xmlDoc = new XmlDocument();
        xmlDoc.PreserveWhitespace = false;
        // The layer template is read from SnapCircle.xml in the application's physical root. Its
        // first ResourceId and FeatureName elements are then filled in to point at the new feature
        // source and class.
        xmlDoc.Load(Request.ServerVariables["APPL_PHYSICAL_PATH"] + "SnapCircle.xml");

        XmlNode resourceIdNode = xmlDoc.GetElementsByTagName("ResourceId").Item(0);
        XmlNode resourceIdTextNode = xmlDoc.CreateTextNode(featureSourceId.ToString());
        // The identifier is added as a text child instead of replacing InnerText, so the
        // template's ResourceId element is expected to be empty.
        resourceIdNode.AppendChild(resourceIdTextNode);

        XmlNode featureNameNode = xmlDoc.GetElementsByTagName("FeatureName").Item(0);
        featureNameNode.InnerText = layerName;

        MemoryStream ms = new MemoryStream();
        xmlDoc.Save(ms);
        byte[] layerDefinitionInByte = ms.ToArray();
        Encoding encoding = UTF8Encoding.UTF8;
        // The saved bytes are decoded to a string. The first character is then dropped, and the
        // rest is encoded again into the byte array that becomes the layer definition.
        string str = new string(encoding.GetChars(layerDefinitionInByte));
        //Remove invalid characters
        layerDefinitionInByte = new byte[str.Length - 1];
        encoding.GetBytes(str, 1, str.Length - 1, layerDefinitionInByte, 0);

        MgByteSource byteSource = new MgByteSource(layerDefinitionInByte, layerDefinitionInByte.Length);
        byteSource.SetMimeType(MgMimeType.Xml);
        MgResourceIdentifier layerDefinitionId = new MgResourceIdentifier("Session:" + map.GetSessionId() + "//" + layerName + ".LayerDefinition");

        // Stores the layer definition in the session repository; the layer created next reads it
        // through the resource service.
        resourceService.SetResource(layerDefinitionId, byteSource.GetReader(), null);

        MgLayer layer = new MgLayer(layerDefinitionId, resourceService);

        layer.SetName(layerName);
        layer.SetLegendLabel("Snap Circle");
        // The layer is hidden from the legend and cannot be selected, so it serves only as a
        // drawing overlay.
        layer.SetDisplayInLegend(false);
        layer.SetSelectable(false);
        layer.SetVisible(true);

        // Inserts the layer at the front of the map's layer collection. The map is then saved so
        // that later requests that reopen it find the layer.
        map.GetLayers().Insert(0, layer);
        map.Save(resourceService);

        return layer;
    }

    private void DrawSnapCircles(string sessionID, string mapName, String digiInfo, double radius)
    {
        MgSiteConnection siteConn = null;
        MgResourceService resourceService = null;
        MgFeatureService featureService = null;

        try
        {
            siteConn = new MgSiteConnection();
            OpenSiteConnection(siteConn, sessionID);
            resourceService = (MgResourceService)siteConn.CreateService(MgServiceType.ResourceService);
            featureService = (MgFeatureService)siteConn.CreateService(MgServiceType.FeatureService);

            MgMap map = new MgMap();
            map.Open(resourceService, mapName);

            // The snap layer is created lazily. If it is not found, CreateSnapCircleLayer adds it
            // and saves the map before any circle is inserted.
            MgLayer layer = GetLayerByName(map, "snapPointLayer");
            if (layer == null)
            {
                layer = CreateSnapCircleLayer(resourceService, featureService, map, "snapPointLayer");
            }

            MgFeatureCommandCollection commands = new MgFeatureCommandCollection();
            MgPropertyCollection properties = new MgPropertyCollection();
            MgAgfReaderWriter agfRW = new MgAgfReaderWriter();
            MgGeometryFactory factory = new MgGeometryFactory();

            // digiInfo is wrapped in a Points root so that several Point elements parse as one
            // document. Clearing XmlResolver stops the parser from resolving external resources.
            string insertString = "<Points>" + digiInfo + "</Points>";
            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;
            doc.LoadXml(insertString);
            XmlNodeList pointNodes = doc.GetElementsByTagName("Point");

            for (int i = 0; i < pointNodes.Count; i++)
            {
                XmlNode point = pointNodes.Item(i);

                // Reads X and Y from a Point's first and second child nodes, whatever those
                // children are named. For example, <Point><X>1.5</X><Y>2</Y></Point> gives x=1.5
                // and y=2.
                double xCoord = Double.Parse(point.ChildNodes.Item(0).InnerText, CultureInfo.InvariantCulture);
                double yCoord = Double.Parse(point.ChildNodes.Item(1).InnerText, CultureInfo.InvariantCulture);

                // Each point is written to the feature source at once through its own update call.
                InsertCircle(resourceService, featureService, map, xCoord, yCoord, radius);

                MgPoint pt = factory.CreatePoint(factory.CreateCoordinateXY(xCoord, yCoord));

                properties.Clear();
                properties.Add(new MgGeometryProperty("Location", agfRW.Write(pt)));
                commands.Add(new MgInsertFeatures("snapPointLayer", properties));
            }

            layer.SetVisible(true);
            layer.SetSelectable(false);
            layer.ForceRefresh();
            // Saves the map so the refreshed layer state persists for the session.
            map.Save(resourceService);
        }
        catch (System.Exception e)
        {
            throw e;
        }
        finally
        {
            // Disposes the connection and services whether the work succeeded or threw; a null
            // check skips any that were never created.
            if (siteConn != null)
                siteConn.Dispose();

            if (resourceService != null)
                resourceService.Dispose();

            if (featureService != null)
                featureService.Dispose();
        }
    }

    private void InsertCircle(MgResourceService resourceService, MgFeatureService featureService, MgMap map, double centerX, double centerY, double radius)
    {
        string sessionID = map.GetSessionId();
        const string layerName = "snapPointLayer";
        // Does nothing when the snap layer is absent, so the layer must be created before circles
        // are drawn.
        MgLayer layer = GetLayerByName(map, layerName);
        if (layer == null)
            return;

        MgCoordinateSystemFactory csFactory = new MgCoordinateSystemFactory();
        string mapSRS = GetMapSRS(map);
        MgCoordinateSystem mapCS = csFactory.Create(mapSRS);
        // The radius arrives in meters and is converted to map units before the circle's points
        // are computed.
        radius = mapCS.ConvertMetersToCoordinateSystemUnits(radius);

        MgFeatureCommandCollection commands = new MgFeatureCommandCollection();
        MgPropertyCollection properties = new MgPropertyCollection();
        MgGeometryFactory factory = new MgGeometryFactory();
        MgCurveSegmentCollection curves = new MgCurveSegmentCollection();

        // Builds the circle as two half-arcs. For center (10,20) and radius 5, the upper arc runs
        // from (5,20) through (10,25) to (15,20). The lower arc then returns from (15,20) through
        // (10,15) to (5,20), which closes the curve.
        MgCoordinate startCoordinate = factory.CreateCoordinateXY(centerX - radius, centerY);
        MgCoordinate endCoordinate = factory.CreateCoordinateXY(centerX + radius, centerY);
        MgCoordinate midCoordinate = factory.CreateCoordinateXY(centerX, centerY + radius);
        MgArcSegment upSemiCircle = factory.CreateArcSegment(startCoordinate, endCoordinate, midCoordinate);

        midCoordinate = factory.CreateCoordinateXY(centerX, centerY - radius);
        MgArcSegment downSemiCircle = factory.CreateArcSegment(endCoordinate, startCoordinate, midCoordinate);

        curves.Add(upSemiCircle);
        curves.Add(downSemiCircle);
        MgCurveString curveStr = factory.CreateCurveString(curves);

        MgAgfReaderWriter agfRW = new MgAgfReaderWriter();

        properties.Add(new MgGeometryProperty("Location", agfRW.Write(curveStr)));
        // Inserts into the class named by the layer itself, which for a layer from
        // CreateSnapCircleLayer is the class created there.
        string featureClassName = layer.GetFeatureClassName();
        commands.Add(new MgInsertFeatures(featureClassName, properties));

        if (commands.GetCount() > 0)
        {
            MgResourceIdentifier featSourceID = new MgResourceIdentifier("Session:" + map.GetSessionId() + "//" + layer.GetName() + ".FeatureSource");
            MgPropertyCollection res = featureService.UpdateFeatures(featSourceID, commands, false);

            // Update results are closed right away so their feature readers are not left open.
            ReleaseReader(res, commands);

            layer.SetVisible(true);
            layer.ForceRefresh();
            map.Save(resourceService);
        }
    }

    /// <summary>
    /// Matches each result to the command at the same index. It closes the reader returned for each
    /// insert, and it stops at the first insert result that carries no reader.
    /// </summary>
    private void ReleaseReader(MgPropertyCollection res, MgFeatureCommandCollection commands)
    {
        if (res == null)
            return;
        for (int i = 0; i < res.GetCount(); i++)
        {
            MgFeatureCommand cmd = commands.GetItem(i);
            if (cmd is MgInsertFeatures)
            {
                MgFeatureProperty value = res.GetItem(i) as MgFeatureProperty;
                if (value != null)
                {
                    MgFeatureReader reader = value.GetValue() as MgFeatureReader;
                    if (reader == null)
                        return;
                    reader.Close();
                }
            }
        }
    }

    private void RemoveSnapCircles(string sessionID, string mapName, string layerName)
    {
        MgSiteConnection siteConn = null;
        MgResourceService resourceService = null;
        MgFeatureService featureService = null;

        try
        {
            siteConn = new MgSiteConnection();
            OpenSiteConnection(siteConn, sessionID);
            resourceService = (MgResourceService)siteConn.CreateService(MgServiceType.ResourceService);
            featureService = (MgFeatureService)siteConn.CreateService(MgServiceType.FeatureService);

            MgMap map = new MgMap();
            map.Open(resourceService, mapName);

            MgLayer layer = GetLayerByName(map, "snapPointLayer");
            if (layer != null)
            {
                MgFeatureCommandCollection commands = new MgFeatureCommandCollection();
                commands.Add(new MgDeleteFeatures(layerName, "ID>=0"));

                MgResourceIdentifier featSourceID = new MgResourceIdentifier("Session:" + sessionID + "//" + layerName + ".FeatureSource");
                featureService.UpdateFeatures(featSourceID, commands, false);

                layer.SetVisible(true);
                layer.ForceRefresh();
                map.Save(resourceService);
            }
        }
        catch (System.Exception e)
        {
            throw e;
        }
        finally
        {
            if (siteConn != null)
                siteConn.Dispose();

            if (resourceService != null)
                resourceService.Dispose();

            if (featureService != null)
                featureService.Dispose();
        }
    }

    private void OpenSiteConnection(MgSiteConnection siteConnection, string sessionID)
    {
        // Initializes the MapGuide web tier from webconfig.ini, one folder above the application's
        // physical path, on each call before a connection is opened.
        MapGuideApi.MgInitializeWebTier(Request.ServerVariables["APPL_PHYSICAL_PATH"] + "..\\webconfig.ini");
        // Authenticates with the session id alone, so the connection acts within that existing
        // MapGuide session.
        MgUserInformation userInfo = new MgUserInformation(sessionID);

        siteConnection.Open(userInfo);
    }

    /// <summary>
    /// Returns the first layer whose name matches exactly, case-sensitively, or null when none
    /// does. Items that are not MgLayer instances are skipped.
    /// </summary>
    private MgLayer GetLayerByName(MgMap map, string layerName)
    {
        MgLayer layerResult = null;
        int iLayers = map.GetLayers().GetCount();

        for (int i = 0; i < iLayers; i++)
        {
            MgLayer layer = map.GetLayers().GetItem(i) as MgLayer;
            if (layer != null)
            {
                if (string.Compare(layerName, layer.GetName(), false) == 0)
                {
                    layerResult = layer;
                    break;
                }
            }
        }

        return layerResult;
    }
}
