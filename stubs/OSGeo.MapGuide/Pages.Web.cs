// Stand-in for the map server platform API: the members the web site's snap-circle helper (ajaxprocess.aspx)
// and redlining export (redliningexport.aspx) call: the session feature source of an SDF file, arcs and
// curve strings, the mapping (plot) and KML services. The renderers behind plots and KML and curve
// geometry are not here: those calls end with NotSupportedException.
using System;
using System.Collections.Generic;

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

        /// <summary>The feature data library stand-in holds no curves: a curve string is not made.</summary>
        public MgCurveString CreateCurveString(MgCurveSegmentCollection segments)
        {
            throw new NotSupportedException("The feature data library stand-in has no curve geometry.");
        }
    }

    public partial class MgCurveString : MgGeometry
    {
        public MgCurveString(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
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

    /// <summary>The mapping service: plots a map. The plot renderer is not here.</summary>
    public class MgMappingService : MgService
    {
        public MgByteReader GeneratePlot(MgMap map, MgCoordinate center, double scale, MgPlotSpecification plotSpec, MgLayout layout, MgDwfVersion dwfVersion)
        {
            throw new NotSupportedException("The map server stand-in has no plot renderer.");
        }
    }

    /// <summary>The KML service: a layer's features as KML. The KML renderer is not here.</summary>
    public class MgKmlService : MgService
    {
        public MgByteReader GetFeaturesKml(MgLayer layer, MgEnvelope extents, int width, int height, double dpi, int drawOrder, string agentUri)
        {
            throw new NotSupportedException("The map server stand-in has no KML renderer.");
        }
    }
}
