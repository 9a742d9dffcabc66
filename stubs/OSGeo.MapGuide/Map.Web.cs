// Stand-in for the map server's web tier: the runtime map (MgMap, made from a map definition in the
// repository with its layers and groups, kept by session and name in the session repository as
// Session:<session>//<name>.Map), its selection, the units of map definitions' coordinate systems, the localizer, and the
// property forms of the platform's getters the web code reads.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace OSGeo.MapGuide
{
    public abstract partial class MgMapBase
    {
        public string MapSRS { get { return GetMapSRS(); } }
        public MgEnvelope MapExtent { get { return GetMapExtent(); } }
        public MgPoint ViewCenter { get { return GetViewCenter(); } }
        public double ViewScale { get { return GetViewScale(); } }
        public int DisplayDpi { get { return GetDisplayDpi(); } }
        public int DisplayWidth { get { return GetDisplayWidth(); } }
        public int DisplayHeight { get { return GetDisplayHeight(); } }
        public MgResourceIdentifier MapDefinition { get { return GetMapDefinition(); } }
    }

    public partial class MgPoint
    {
        public MgCoordinate Coordinate { get { return GetCoordinate(); } }
    }

    /// <summary>A runtime map: made from a map definition, saved and opened again by session and name.</summary>
    public partial class MgMap : MgMapBase
    {
        private readonly MgLayerCollection layers = new MgLayerCollection();
        private readonly MgLayerGroupCollection groups = new MgLayerGroupCollection();
        private MgResourceIdentifier mapDefinition;
        private string name = string.Empty;
        private string srs = string.Empty;
        private string backgroundColor = "FFFFFFFF";
        private MgEnvelope extent;
        private MgPoint center;
        private double scale;
        private int dpi = 96, width, height;

        /// <summary>
        /// Here the object id is the map's name; the platform's map has an object id of its own
        /// that is created apart from the name.
        /// </summary>
        public override string GetObjectId() { return name; }
        public override MgResourceIdentifier GetMapDefinition() { return mapDefinition; }
        public override string GetMapSRS() { return srs; }
        public override MgEnvelope GetMapExtent() { return extent; }
        public override MgLayerCollection GetLayers() { return layers; }
        public override MgLayerGroupCollection GetLayerGroups() { return groups; }
        public override MgPoint GetViewCenter() { return center; }
        public override double GetViewScale() { return scale; }
        public override MgEnvelope GetDataExtent() { return extent; }
        public override int GetDisplayDpi() { return dpi; }
        public override int GetDisplayWidth() { return width; }
        public override int GetDisplayHeight() { return height; }
        /// <summary>
        /// This stub always reports no finite display scales, even when the map definition lists
        /// some; the platform's map reads them from the map definition.
        /// </summary>
        public override int GetFiniteDisplayScaleCount() { return 0; }
        /// <summary>
        /// With the count fixed at zero, every index is out of range, so this always throws.
        /// </summary>
        public override double GetFiniteDisplayScaleAt(int index) { throw new ArgumentOutOfRangeException("index"); }
        public override string GetBackgroundColor() { return backgroundColor; }
        public override string GetName() { return name; }

        /// <summary>Reads the map definition's coordinate system, extents, background colour, layer groups and layers.</summary>
        public override void Create(MgResourceService resourceService, MgResourceIdentifier mapDefinition, string mapName)
        {
            XElement root = XDocument.Parse(resourceService.GetResourceContent(mapDefinition).ToString()).Root;
            this.mapDefinition = mapDefinition;
            sessionId = resourceService.SessionId ?? string.Empty;
            srs = (string)root.Element("CoordinateSystem") ?? string.Empty;
            backgroundColor = (string)root.Element("BackgroundColor") ?? backgroundColor;
            XElement e = root.Element("Extents");
            Create(srs, e == null ? new MgEnvelope(0, 0, 0, 0) : new MgEnvelope(Number(e, "MinX"), Number(e, "MinY"), Number(e, "MaxX"), Number(e, "MaxY")), mapName);
            foreach (XElement g in root.Elements("MapLayerGroup"))
                groups.Add(new Group((string)g.Element("Name"), (string)g.Element("Visible") != "false"));
            foreach (XElement l in root.Elements("MapLayer"))
            {
                var layer = new MgLayer(new MgResourceIdentifier((string)l.Element("ResourceId")), resourceService);
                layer.SetName((string)l.Element("Name"));
                layer.SetVisible((string)l.Element("Visible") != "false");
                layer.SetSelectable((string)l.Element("Selectable") != "false");
                layer.SetLegendLabel((string)l.Element("LegendLabel") ?? string.Empty);
                layer.SetGroup(groups.GetItem((string)l.Element("Group") ?? string.Empty));
                layers.Add(layer);
            }
        }

        public override void Create(string mapSRS, MgEnvelope mapExtent, string mapName)
        {
            srs = mapSRS;
            extent = mapExtent;
            name = mapName;
            MgCoordinate ll = mapExtent.GetLowerLeftCoordinate(), ur = mapExtent.GetUpperRightCoordinate();
            center = new MgGeometryFactory().CreatePoint(new MgGeometryFactory().CreateCoordinateXY((ll.X + ur.X) / 2, (ll.Y + ur.Y) / 2));
        }

        /// <summary>Opens the map saved under the name in the service's session, with its layers and groups.</summary>
        public override void Open(MgResourceService resourceService, string mapName)
        {
            var id = new MgResourceIdentifier(MgRepositoryType.Session + ":" + resourceService.SessionId + "//" + mapName + "." + MgResourceType.Map);
            if (string.IsNullOrEmpty(mapName) || !resourceService.ResourceExists(id))
                throw new MgResourceNotFoundException("Session map " + mapName);
            XElement root = XElement.Parse(resourceService.GetResourceContent(id).ToString());
            string definition = (string)root.Attribute("MapDefinition");
            mapDefinition = string.IsNullOrEmpty(definition) ? null : new MgResourceIdentifier(definition);
            sessionId = resourceService.SessionId;
            srs = (string)root.Attribute("SRS");
            backgroundColor = (string)root.Attribute("BackgroundColor");
            double[] v = ((string)root.Attribute("View")).Split(' ').Select(n => double.Parse(n, CultureInfo.InvariantCulture)).ToArray();
            extent = new MgEnvelope(v[0], v[1], v[2], v[3]);
            center = new MgGeometryFactory().CreatePoint(new MgGeometryFactory().CreateCoordinateXY(v[4], v[5]));
            scale = v[6];
            dpi = (int)v[7];
            width = (int)v[8];
            height = (int)v[9];
            name = mapName;
            groups.Clear();
            foreach (XElement g in root.Elements("Group"))
                groups.Add(new Group((string)g.Attribute("Name"), (bool)g.Attribute("Visible")));
            layers.Clear();
            foreach (XElement l in root.Elements("Layer"))
                layers.Add(MgLayer.FromXml(l, groups));
        }

        public void Save(MgResourceService resourceService)
        {
            Save(resourceService, new MgResourceIdentifier(MgRepositoryType.Session + ":" + sessionId + "//" + name + "." + MgResourceType.Map));
        }

        /// <summary>Saves the map in the session (without a service, through the repository all services share); it opens again under the resource's name.</summary>
        public void Save(MgResourceService resourceService, MgResourceIdentifier resourceId)
        {
            MgCoordinate ll = extent.GetLowerLeftCoordinate(), ur = extent.GetUpperRightCoordinate(), c = center.GetCoordinate();
            var root = new XElement("Map",
                new XAttribute("MapDefinition", mapDefinition == null ? string.Empty : mapDefinition.ToString()),
                new XAttribute("SRS", srs), new XAttribute("BackgroundColor", backgroundColor),
                new XAttribute("View", string.Join(" ", new[] { ll.X, ll.Y, ur.X, ur.Y, c.X, c.Y, scale, dpi, width, height }.Select(n => n.ToString("R", CultureInfo.InvariantCulture)))),
                groups.Select(g => new XElement("Group", new XAttribute("Name", g.GetName()), new XAttribute("Visible", ((Group)g).Visible))),
                layers.OfType<MgLayer>().Select(l => l.ToXml()));
            (resourceService ?? new MgResourceService()).SetResource(resourceId, new MgByteReader(root.ToString(), MgMimeType.Xml), null);
        }

        /// <summary>The viewer's view of the map: its centre, scale and display size.</summary>
        public void SetViewCenterXY(double x, double y)
        {
            center = new MgGeometryFactory().CreatePoint(new MgGeometryFactory().CreateCoordinateXY(x, y));
        }

        public void SetViewScale(double viewScale) { scale = viewScale; }

        public void SetDisplaySize(int displayWidth, int displayHeight)
        {
            width = displayWidth;
            height = displayHeight;
        }

        private static double Number(XElement parent, string name)
        {
            return double.Parse((string)parent.Element(name) ?? "0", CultureInfo.InvariantCulture);
        }

        /// <summary>A layer group of the map definition.</summary>
        private sealed class Group : MgLayerGroup
        {
            private readonly string name;

            public Group(string name, bool visible)
            {
                this.name = name;
                Visible = visible;
            }

            public bool Visible { get; private set; }
            public override string GetName() { return name; }
            public override void SetVisible(bool visible) { Visible = visible; }
        }
    }

    /// <summary>The selection of a runtime map, saved with it in the session.</summary>
    public class MgSelection : MgSelectionBase
    {
        private readonly MgMap map;

        public MgSelection(MgMap map) : base(map)
        {
            this.map = map;
        }

        private static MgResourceIdentifier Id(MgResourceService resourceService, string mapName)
        {
            return new MgResourceIdentifier(MgRepositoryType.Session + ":" + resourceService.SessionId + "//" + mapName + ".Selection");
        }

        public void Save(MgResourceService resourceService, string mapName)
        {
            resourceService.SetResource(Id(resourceService, mapName), new MgByteReader("<Selection>" + System.Security.SecurityElement.Escape(ToXml()) + "</Selection>", MgMimeType.Xml), null);
        }

        public void Save(MgResourceService resourceService)
        {
            Save(resourceService, map.GetName());
        }

        /// <summary>The selection saved for the map name (none where none was).</summary>
        public void Open(MgResourceService resourceService, string mapName)
        {
            MgResourceIdentifier id = Id(resourceService, mapName);
            FromXml(resourceService.ResourceExists(id) ? XElement.Parse(resourceService.GetResourceContent(id).ToString()).Value : string.Empty);
        }

        public override MgFeatureReader GetSelectedFeatures(MgLayerBase layer, string featureClass, bool mappedOnly)
        {
            // This stub always throws, so nothing selected through this class can be read back;
            // the platform's selection returns a reader over the selected features of the layer.
            throw new MgException("Nothing is selected on " + map.GetName());
        }

        public override MgFeatureReader GetSelectedFeatures(MgLayerBase layer, string featureClass, MgStringCollection propertyNames)
        {
            // This stub always throws here as well, and the property names are never used; the
            // platform's selection returns the selected features restricted to those properties.
            throw new MgException("Nothing is selected on " + map.GetName());
        }
    }

    /// <summary>A coordinate system's unit, read from its well-known text (UNIT["name", metres per unit]).</summary>
    public partial class MgCoordinateSystem
    {
        public string Wkt { get; internal set; } = string.Empty;

        private string[] UnitParts
        {
            get
            {
                int unit = Wkt.LastIndexOf("UNIT[", StringComparison.OrdinalIgnoreCase);
                return unit < 0 ? new string[0] : Wkt.Substring(unit + 5).Split(',', ']');
            }
        }

        public string GetUnits()
        {
            string[] parts = UnitParts;
            return parts.Length > 0 ? parts[0].Trim().Trim('"') : "Meter";
        }

        public double ConvertCoordinateSystemUnitsToMeters(double units)
        {
            string[] parts = UnitParts;
            double value;
            if (parts.Length > 1 && double.TryParse(parts[1], NumberStyles.Float, CultureInfo.InvariantCulture, out value))
                return units * value;
            return units;
        }
    }

    /// <summary>The web tier's strings by key and locale: the files under the localized path, else the key.</summary>
    public static class MgLocalizer
    {
        private static string path;

        public static void SetLocalizedFilesPath(string localizedFilesPath)
        {
            // The path is kept, but GetString never reads it.
            path = localizedFilesPath;
        }

        public static string GetString(string id, string locale)
        {
            // This stub ignores both the locale and the files path and always returns the id
            // unchanged; the web tier's localizer looks the id up in the string files for the
            // locale.
            return id;
        }
    }

    public class MgApplicationException : MgException
    {
        public MgApplicationException(string message) : base(message) { }
    }

    public class MgSessionExpiredException : MgException
    {
        public MgSessionExpiredException(string message) : base(message) { }
    }
}
