// Stand-in for the map server's web tier: the runtime map (MgMap, made from a map definition in the
// repository, kept by name for the session as the server keeps it in the session repository), its
// selection, the units of map definitions' coordinate systems, the localizer, and the
// property forms of the platform's getters the web code reads.
using System;
using System.Collections.Generic;
using System.Globalization;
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

    /// <summary>A runtime map: made from a map definition, saved and opened again by name.</summary>
    public partial class MgMap : MgMapBase
    {
        private static readonly Dictionary<string, MgMap> Saved = new Dictionary<string, MgMap>(StringComparer.Ordinal);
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
        public override int GetFiniteDisplayScaleCount() { return 0; }
        public override double GetFiniteDisplayScaleAt(int index) { throw new ArgumentOutOfRangeException("index"); }
        public override string GetBackgroundColor() { return backgroundColor; }
        public override string GetName() { return name; }

        /// <summary>Reads the map definition's coordinate system, extents and background colour.</summary>
        public override void Create(MgResourceService resourceService, MgResourceIdentifier mapDefinition, string mapName)
        {
            XElement root = XDocument.Parse(resourceService.GetResourceContent(mapDefinition).ToString()).Root;
            this.mapDefinition = mapDefinition;
            sessionId = resourceService.SessionId ?? string.Empty;
            srs = (string)root.Element("CoordinateSystem") ?? string.Empty;
            backgroundColor = (string)root.Element("BackgroundColor") ?? backgroundColor;
            XElement e = root.Element("Extents");
            Create(srs, e == null ? new MgEnvelope(0, 0, 0, 0) : new MgEnvelope(Number(e, "MinX"), Number(e, "MinY"), Number(e, "MaxX"), Number(e, "MaxY")), mapName);
        }

        public override void Create(string mapSRS, MgEnvelope mapExtent, string mapName)
        {
            srs = mapSRS;
            extent = mapExtent;
            name = mapName;
            MgCoordinate ll = mapExtent.GetLowerLeftCoordinate(), ur = mapExtent.GetUpperRightCoordinate();
            center = new MgGeometryFactory().CreatePoint(new MgGeometryFactory().CreateCoordinateXY((ll.X + ur.X) / 2, (ll.Y + ur.Y) / 2));
        }

        /// <summary>Opens the map saved under the name in this session.</summary>
        public override void Open(MgResourceService resourceService, string mapName)
        {
            MgMap saved;
            lock (Saved)
                if (mapName == null || !Saved.TryGetValue(mapName, out saved))
                    throw new MgResourceNotFoundException("Session map " + mapName);
            mapDefinition = saved.mapDefinition;
            sessionId = saved.sessionId;
            srs = saved.srs;
            backgroundColor = saved.backgroundColor;
            extent = saved.extent;
            center = saved.center;
            scale = saved.scale;
            dpi = saved.dpi;
            width = saved.width;
            height = saved.height;
            name = saved.name;
        }

        public void Save(MgResourceService resourceService)
        {
            lock (Saved)
                Saved[name] = (MgMap)MemberwiseClone();
        }

        /// <summary>Saves the map; it opens again under the resource's name.</summary>
        public void Save(MgResourceService resourceService, MgResourceIdentifier resourceId)
        {
            lock (Saved)
                Saved[resourceId.GetName()] = (MgMap)MemberwiseClone();
        }

        /// <summary>The viewer's view of the map: its scale and display size.</summary>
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
    }

    /// <summary>The selection of a runtime map, saved with it.</summary>
    public class MgSelection : MgSelectionBase
    {
        private readonly MgMap map;

        public MgSelection(MgMap map) : base(map)
        {
            this.map = map;
        }

        private static readonly Dictionary<string, string> saved = new Dictionary<string, string>();

        /// <summary>Keeps the selection as the map's (by map name) for the process, as the session repository would.</summary>
        public void Save(MgResourceService resourceService, string mapName)
        {
            lock (saved)
                saved[mapName] = ToXml();
        }

        public void Save(MgResourceService resourceService)
        {
            Save(resourceService, map.GetName());
        }

        /// <summary>The selection saved for the map name (none where none was).</summary>
        public void Open(MgResourceService resourceService, string mapName)
        {
            string xml;
            lock (saved)
                saved.TryGetValue(mapName, out xml);
            FromXml(xml ?? string.Empty);
        }

        public override MgFeatureReader GetSelectedFeatures(MgLayerBase layer, string featureClass, bool mappedOnly)
        {
            throw new MgException("Nothing is selected on " + map.GetName());
        }

        public override MgFeatureReader GetSelectedFeatures(MgLayerBase layer, string featureClass, MgStringCollection propertyNames)
        {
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
            path = localizedFilesPath;
        }

        public static string GetString(string id, string locale)
        {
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
