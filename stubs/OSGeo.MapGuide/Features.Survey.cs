// Stand-in for the map server platform API (OSGeo.MapGuide): the feature commands of an update
// batch (insert, update, delete) and the property kinds the map survey add-on (054) writes.
using System;

namespace OSGeo.MapGuide
{
    public class MgUpdateFeatures : MgFeatureCommand
    {
        public MgUpdateFeatures(string featureClassName, MgPropertyCollection propertyValues, string filterText)
        {
            FeatureClassName = featureClassName;
            PropertyValues = propertyValues;
            FilterText = filterText;
        }
        public string FeatureClassName { get; private set; }
        public MgPropertyCollection PropertyValues { get; private set; }
        public string FilterText { get; private set; }
    }

    public class MgDeleteFeatures : MgFeatureCommand
    {
        public MgDeleteFeatures(string featureClassName, string filterText)
        {
            FeatureClassName = featureClassName;
            FilterText = filterText;
        }
        public string FeatureClassName { get; private set; }
        public string FilterText { get; private set; }
    }
}

namespace OSGeo.MapGuide
{
    public partial class MgResourceIdentifier
    {
        public string ResourceType { get { return GetResourceType(); } }
    }

    /// <summary>The dimension bits of a coordinate.</summary>
    public class MgCoordinateDimension
    {
        public const int XY = 1;
        public const int XYZ = 2;
        public const int M = 4;
    }

    public partial class MgCoordinate
    {
        public int GetDimension() { return HasZ ? MgCoordinateDimension.XYZ : MgCoordinateDimension.XY; }
    }

    public partial class MgEnvelope
    {
        /// <summary>A null envelope (no extent yet).</summary>
        public MgEnvelope() { }

        public MgEnvelope(MgCoordinate corner1, MgCoordinate corner2)
            : this(corner1.X, corner1.Y, corner2.X, corner2.Y)
        {
        }

        public double Width { get { return GetWidth(); } }
        public double Height { get { return GetHeight(); } }
    }

    public abstract partial class MgLayerBase
    {
        internal string objectId = Guid.NewGuid().ToString();

        public bool Visible { get { return IsVisible(); } set { SetVisible(value); } }
        public string LegendLabel { get; set; }

        /// <summary>The layer's unique id in its map (kept with the map when it is saved).</summary>
        public string GetObjectId() { return objectId; }
    }

    public partial class MgSelectionBase
    {
        private readonly System.Collections.Generic.List<MgFeatureReader> added = new System.Collections.Generic.List<MgFeatureReader>();

        /// <summary>Adds the features of the reader (up to nFeatures, 0 for all) of a layer.</summary>
        public virtual void AddFeatures(MgLayerBase layer, MgFeatureReader featureReader, int nFeatures)
        {
            added.Add(featureReader);
        }
    }

    public partial class MgPropertyCollection
    {
        public int IndexOf(string name) { return items.FindIndex(p => p.GetName() == name); }
    }

    public abstract partial class MgProperty
    {
        /// <summary>The MgPropertyType of the value this property holds.</summary>
        public int GetPropertyType()
        {
            if (this is MgStringProperty) return MgPropertyType.String;
            if (this is MgDoubleProperty) return MgPropertyType.Double;
            if (this is MgInt16Property) return MgPropertyType.Int16;
            if (this is MgInt32Property) return MgPropertyType.Int32;
            if (this is MgInt64Property) return MgPropertyType.Int64;
            if (this is MgSingleProperty) return MgPropertyType.Single;
            if (this is MgBooleanProperty) return MgPropertyType.Boolean;
            if (this is MgDateTimeProperty) return MgPropertyType.DateTime;
            if (this is MgGeometryProperty) return MgPropertyType.Geometry;
            if (this is MgFeatureProperty) return MgPropertyType.Feature;
            return MgPropertyType.Null;
        }
    }

    public partial class MgNullableProperty
    {
        public void SetNull(bool isNull)
        {
            if (isNull) value = null;
        }
    }

    public partial class MgDateTime
    {
        public MgDateTime(short year, short month, short day, short hour, short minute, short second, int microsecond)
        {
            Value = new DateTime(year, month, day, hour, minute, second).AddTicks(microsecond * 10L);
        }

        public short Year { get { return (short)Value.Year; } }
        public short Month { get { return (short)Value.Month; } }
        public short Day { get { return (short)Value.Day; } }
        public short Hour { get { return (short)Value.Hour; } }
        public short Minute { get { return (short)Value.Minute; } }
        public short Second { get { return (short)Value.Second; } }
        public bool IsDate() { return true; }
        public bool IsTime() { return Value.TimeOfDay != TimeSpan.Zero; }
        public bool IsDateTime() { return IsDate() && IsTime(); }
    }

    /// <summary>The one-row form of an insert the survey commands (054) write.</summary>
    public partial class MgInsertFeatures
    {
        public MgInsertFeatures(string featureClassName, MgPropertyCollection propertyValues)
            : this(featureClassName, OneRow(propertyValues))
        {
        }

        private static MgBatchPropertyCollection OneRow(MgPropertyCollection propertyValues)
        {
            MgBatchPropertyCollection rows = new MgBatchPropertyCollection();
            rows.Add(propertyValues);
            return rows;
        }
    }

    public partial class MgFeatureProperty
    {
        public MgFeatureReader GetValue() { return (MgFeatureReader)ObjectValue; }
    }

    /// <summary>
    /// The survey's reading of a catalog system: its datum and ellipsoid (WGS84 but for the
    /// arbitrary X-Y systems) and its unit code (1, meter; the Lat Long system's degrees have none
    /// of the linear codes). The catalog holds no EPSG table, so a WKT is not converted.
    /// </summary>
    public partial class MgCoordinateSystemFactory
    {
        public int ConvertWktToEpsgCode(string wkt) { throw new MgException("No EPSG code in the catalog for: " + wkt); }
    }

    public partial class MgCoordinateSystem
    {
        public string Datum { get { return GetEllipsoid().Length == 0 ? string.Empty : "WGS84"; } }
        public string Ellipsoid { get { return GetEllipsoid(); } }
        public int GetUnitCode() { return GetProjectionCode() == MgCoordinateSystemProjectionCode.LL ? 1001 : 1; }
    }

    public partial class MgCoordinateSystemCatalog
    {
        /// <summary>The catalog's units are built in; nothing is to be read.</summary>
        public void GetUnitInformation() { }
    }
}
