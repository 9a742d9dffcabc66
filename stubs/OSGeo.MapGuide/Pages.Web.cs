// Stand-in for the map server platform API: the members the web site's snap-circle helper (ajaxprocess.aspx)
// and redlining export (redliningexport.aspx) call: the session feature source of an SDF file, arcs and
// curve strings (stroked, the feature data library stand-in having no curves), the mapping service's
// plot and the KML of a layer's features.
using System;
using System.Collections.Generic;
using System.Linq;

namespace OSGeo.MapGuide
{
    public partial class MgMap
    {
        public MgEnvelope DataExtent { get { return GetDataExtent(); } }
    }

    public partial class MgDataPropertyDefinition
    {
        public void SetReadOnly(bool readOnly) { ReadOnly = readOnly; }
    }

    public partial class MgGeometricPropertyDefinition
    {
        public void SetReadOnly(bool readOnly) { ReadOnly = readOnly; }
        public void SetHasElevation(bool hasElevation) { HasElevation = hasElevation; }
        public void SetHasMeasure(bool hasMeasure) { HasMeasure = hasMeasure; }
    }

    public partial class MgCoordinateSystem
    {
        /// <summary>Metres in the system's unit (UNIT["name", metres per unit]).</summary>
        public double ConvertMetersToCoordinateSystemUnits(double meters)
        {
            return meters / ConvertCoordinateSystemUnitsToMeters(1);
        }
    }

    public partial class MgCoordinateSystemTransform
    {
        public MgEnvelope Transform(MgEnvelope envelope)
        {
            MgCoordinate ll = Transform(envelope.LowerLeft.X, envelope.LowerLeft.Y);
            MgCoordinate ur = Transform(envelope.UpperRight.X, envelope.UpperRight.Y);
            return new MgEnvelope(ll.X, ll.Y, ur.X, ur.Y);
        }
    }

    public class MgInvalidCoordinateSystemException : MgException
    {
        public MgInvalidCoordinateSystemException(string message) : base(message) { }
    }

    public class MgCoordinateSystemTransformFailedException : MgException
    {
        public MgCoordinateSystemTransformFailedException(string message) : base(message) { }
    }

    /// <summary>What a new SDF feature source holds: its spatial context and schema.</summary>
    public class MgCreateSdfParams : MgFeatureSourceParams
    {
        public MgCreateSdfParams(string spatialContextName, string srsWkt, MgFeatureSchema featureSchema)
        {
            SpatialContextName = spatialContextName;
            SrsWkt = srsWkt;
            FeatureSchema = featureSchema;
        }

        public string SpatialContextName { get; private set; }
        public string SrsWkt { get; private set; }
        public MgFeatureSchema FeatureSchema { get; private set; }
    }

    /// <summary>A curve segment: its start and end.</summary>
    public abstract partial class MgCurveSegment : MgGeometryComponent
    {
        protected MgCurveSegment(MgCoordinate start, MgCoordinate end)
        {
            StartCoordinate = start;
            EndCoordinate = end;
        }

        public MgCoordinate StartCoordinate { get; private set; }
        public MgCoordinate EndCoordinate { get; private set; }
    }

    public abstract class MgGeometryComponent : MgSerializable
    {
        protected MgGeometryComponent() { }
        protected MgGeometryComponent(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
    }

    /// <summary>A circular arc from its start through a point on it to its end.</summary>
    public class MgArcSegment : MgCurveSegment
    {
        internal MgArcSegment(MgCoordinate start, MgCoordinate end, MgCoordinate control)
            : base(start, end)
        {
            ControlCoordinate = control;
        }

        public MgCoordinate ControlCoordinate { get; private set; }
    }

    public class MgCurveSegmentCollection : MgGuardDisposable
    {
        private readonly List<MgCurveSegment> items = new List<MgCurveSegment>();

        public void Add(MgCurveSegment segment) { items.Add(segment); }
        public int GetCount() { return items.Count; }
        public MgCurveSegment GetItem(int index) { return items[index]; }
    }

    public partial class MgGeometryFactory
    {
        public MgArcSegment CreateArcSegment(MgCoordinate start, MgCoordinate end, MgCoordinate control)
        {
            return new MgArcSegment(start, end, control);
        }

        /// <summary>The feature data library stand-in holds no curves: a curve string is kept as the line
        /// string stroked along its arcs (32 chords an arc).</summary>
        public MgCurveString CreateCurveString(MgCurveSegmentCollection segments)
        {
            var positions = new OSGeo.FDO.Geometry.DirectPositionCollection();
            foreach (MgCoordinate p in Stroke(segments))
                positions.Add(new OSGeo.FDO.Geometry.DirectPositionImpl(p.X, p.Y));
            using (var factory = new OSGeo.FDO.Geometry.FgfGeometryFactory())
                return new MgCurveString(factory.CreateLineString(positions));
        }

        /// <summary>The points of the arcs, each stroked in 32 chords, ending on each arc's own end.</summary>
        internal static List<MgCoordinate> Stroke(MgCurveSegmentCollection segments)
        {
            var points = new List<MgCoordinate>();
            for (int i = 0; i < segments.GetCount(); i++)
            {
                var arc = (MgArcSegment)segments.GetItem(i);
                MgCoordinate a = arc.StartCoordinate, b = arc.ControlCoordinate, c = arc.EndCoordinate;
                // The centre of the circle through the three points.
                double d = 2 * (a.X * (b.Y - c.Y) + b.X * (c.Y - a.Y) + c.X * (a.Y - b.Y));
                double a2 = a.X * a.X + a.Y * a.Y, b2 = b.X * b.X + b.Y * b.Y, c2 = c.X * c.X + c.Y * c.Y;
                double cx = (a2 * (b.Y - c.Y) + b2 * (c.Y - a.Y) + c2 * (a.Y - b.Y)) / d;
                double cy = (a2 * (c.X - b.X) + b2 * (a.X - c.X) + c2 * (b.X - a.X)) / d;
                double r = Math.Sqrt((a.X - cx) * (a.X - cx) + (a.Y - cy) * (a.Y - cy));
                double start = Math.Atan2(a.Y - cy, a.X - cx), mid = Math.Atan2(b.Y - cy, b.X - cx), end = Math.Atan2(c.Y - cy, c.X - cx);
                // Counter-clockwise from start to end when the control point lies that way, else clockwise.
                double ccw = Angle(end - start), toMid = Angle(mid - start);
                double sweep = toMid <= ccw ? ccw : ccw - 2 * Math.PI;
                for (int k = i == 0 ? 0 : 1; k <= 32; k++)
                    points.Add(k == 32 ? c : new MgCoordinate(cx + r * Math.Cos(start + sweep * k / 32), cy + r * Math.Sin(start + sweep * k / 32), 0, false));
            }
            return points;
        }

        private static double Angle(double radians)
        {
            while (radians < 0) radians += 2 * Math.PI;
            while (radians >= 2 * Math.PI) radians -= 2 * Math.PI;
            return radians;
        }
    }

    public partial class MgCurveString : MgGeometry
    {
        public MgCurveString(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        internal MgCurveString(OSGeo.FDO.Geometry.IGeometry geometry) : base(geometry) { }
    }

    /// <summary>A plot's sheet: its size, units and margins.</summary>
    public class MgPlotSpecification : MgSerializable
    {
        public MgPlotSpecification(float paperWidth, float paperHeight, string pageUnits, float left, float top, float right, float bottom)
        {
            PaperWidth = paperWidth;
            PaperHeight = paperHeight;
            PageUnits = pageUnits;
        }

        public float PaperWidth { get; private set; }
        public float PaperHeight { get; private set; }
        public string PageUnits { get; private set; }
    }

    /// <summary>A plot's layout resource, title and units.</summary>
    public class MgLayout : MgSerializable
    {
        public MgLayout(MgResourceIdentifier layoutDefinition, string title, string units)
        {
            LayoutDefinition = layoutDefinition;
            Title = title;
            Units = units;
        }

        public MgResourceIdentifier LayoutDefinition { get; private set; }
        public string Title { get; private set; }
        public string Units { get; private set; }
    }

    public class MgDwfVersion : MgSerializable
    {
        public MgDwfVersion(string fileVersion, string schemaVersion)
        {
            FileVersion = fileVersion;
            SchemaVersion = schemaVersion;
        }

        public string FileVersion { get; private set; }
        public string SchemaVersion { get; private set; }
    }

    /// <summary>The mapping service: plots a map. The plot renderer (a DWF package) is not here: the plot is a
    /// plain stand-in, the DWF header line and then, as text, what the plot shows (map, centre, scale, sheet,
    /// layout, the visible layers from the top).</summary>
    public class MgMappingService : MgService
    {
        public MgByteReader GeneratePlot(MgMap map, MgCoordinate center, double scale, MgPlotSpecification plotSpec, MgLayout layout, MgDwfVersion dwfVersion)
        {
            var text = new System.Text.StringBuilder();
            text.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "(DWF V{0})\n", dwfVersion.FileVersion);
            text.AppendFormat(System.Globalization.CultureInfo.InvariantCulture, "Map: {0} ({1})\nCentre: {2} {3}\nScale: 1:{4}\nSheet: {5} x {6} {7}\nLayout: {8}\n",
                map.GetName(), map.GetMapDefinition(), center.X, center.Y, scale, plotSpec.PaperWidth, plotSpec.PaperHeight, plotSpec.PageUnits, layout.LayoutDefinition);
            foreach (MgLayerBase layer in map.GetLayers())
                if (layer.IsVisible())
                    text.Append("Layer: ").Append(layer.GetName()).Append('\n');
            return new MgByteReader(text.ToString(), "model/vnd.dwf");
        }
    }

    /// <summary>The KML service: a layer's features as a KML document (a folder named after the layer with a
    /// placemark each: its geometry in longitude and latitude, from the feature source's coordinate system). No
    /// folder where the layer has no features.</summary>
    public class MgKmlService : MgService
    {
        public MgByteReader GetFeaturesKml(MgLayer layer, MgEnvelope extents, int width, int height, double dpi, int drawOrder, string agentUri)
        {
            System.Xml.Linq.XNamespace kml = "http://www.opengis.net/kml/2.2";
            var folder = new System.Xml.Linq.XElement(kml + "Folder", new System.Xml.Linq.XElement(kml + "name", new System.Xml.Linq.XCData(layer.GetName())));
            string geometryName = layer.GetFeatureGeometryName();
            MgSpatialContextReader context = new MgFeatureService().GetSpatialContexts(new MgResourceIdentifier(layer.GetFeatureSourceId()), true);
            context.ReadNext();
            var factory = new MgCoordinateSystemFactory();
            MgCoordinateSystemTransform toLonLat = factory.GetTransform(factory.Create(context.GetCoordinateSystemWkt()), factory.CreateFromCode("LL84"));
            MgFeatureReader reader = layer.SelectFeatures(new MgFeatureQueryOptions());
            while (reader.ReadNext())
                if (!reader.IsNull(geometryName))
                    folder.Add(new System.Xml.Linq.XElement(kml + "Placemark", Kml(kml, new MgAgfReaderWriter().Read(reader.GetGeometry(geometryName)), toLonLat)));
            reader.Close();
            var document = new System.Xml.Linq.XElement(kml + "Document");
            if (folder.Elements(kml + "Placemark").Any())
                document.Add(folder);
            var root = new System.Xml.Linq.XElement(kml + "kml", new System.Xml.Linq.XAttribute("xmlns", kml.NamespaceName), document);
            return new MgByteReader(new System.Xml.Linq.XDocument(root).ToString(), "application/vnd.google-earth.kml+xml");
        }

        private static System.Xml.Linq.XElement Kml(System.Xml.Linq.XNamespace kml, MgGeometry geometry, MgCoordinateSystemTransform toLonLat)
        {
            string coordinates = string.Join(" ", MgGeometry.Positions(geometry.Fdo).Select(p => toLonLat.Transform(p.X, p.Y))
                .Select(p => string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1}", p.X, p.Y)));
            string element = geometry.Fdo is OSGeo.FDO.Geometry.IPoint ? "Point" : geometry.Fdo is OSGeo.FDO.Geometry.IPolygon ? "Polygon" : "LineString";
            var shape = new System.Xml.Linq.XElement(kml + "coordinates", coordinates);
            if (element == "Polygon")
                shape = new System.Xml.Linq.XElement(kml + "outerBoundaryIs", new System.Xml.Linq.XElement(kml + "LinearRing", shape));
            return new System.Xml.Linq.XElement(kml + element, shape);
        }
    }
}
