// Stand-in for the map server platform API (OSGeo.MapGuide): the feature commands of an update
// batch (insert, update, delete) and the property kinds the map survey add-on (054) writes.
using System;

namespace OSGeo.MapGuide
{
    public class MgInsertFeatures : MgFeatureCommand
    {
        public MgInsertFeatures(string featureClassName, MgPropertyCollection propertyValues)
        {
            FeatureClassName = featureClassName;
            PropertyValues = propertyValues;
        }
        public string FeatureClassName { get; private set; }
        public MgPropertyCollection PropertyValues { get; private set; }
    }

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
        public string Name { get { return GetName(); } }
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

    public partial class MgPoint
    {
        public MgCoordinate Coordinate { get { return GetCoordinate(); } }
    }

    public abstract partial class MgLayerBase
    {
        private readonly string objectId = Guid.NewGuid().ToString();

        public string Name { get { return GetName(); } set { SetName(value); } }
        public bool Visible { get { return IsVisible(); } set { SetVisible(value); } }
        public string LegendLabel { get; set; }
        public string FeatureSourceId { get; set; }
        public string FeatureClassName { get; set; }

        /// <summary>The layer's unique id in its map.</summary>
        public string GetObjectId() { return objectId; }
    }

    public abstract partial class MgSelectionBase
    {
        private readonly System.Collections.Generic.List<MgFeatureReader> added = new System.Collections.Generic.List<MgFeatureReader>();

        /// <summary>Adds the features of the reader (up to nFeatures, 0 for all) of a layer.</summary>
        public virtual void AddFeatures(MgLayerBase layer, MgFeatureReader featureReader, int nFeatures)
        {
            added.Add(featureReader);
        }
    }

    public partial class MgSpatialContextReader
    {
        public string CoordinateSystem { get { return GetCoordinateSystem(); } }

        /// <summary>The stand-in keeps no spatial context descriptions.</summary>
        public string Description { get { return string.Empty; } }
    }

    public partial class MgGeometricPropertyDefinition
    {
        public bool HasElevation { get; set; }
    }

    public partial class MgFeatureReader
    {
        public virtual float GetSingle(string propertyName) { return reader.GetSingle(propertyName); }
        public virtual byte GetByte(string propertyName) { return reader.GetByte(propertyName); }
        public virtual MgDateTime GetDateTime(string propertyName) { return new MgDateTime(reader.GetDateTime(propertyName)); }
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

    public class MgBooleanProperty : MgNullableProperty
    {
        public MgBooleanProperty(string name, bool value) : base(name, value) { }
        public bool GetValue() { return (bool)ObjectValue; }
    }

    public class MgSingleProperty : MgNullableProperty
    {
        public MgSingleProperty(string name, float value) : base(name, value) { }
        public float GetValue() { return (float)ObjectValue; }
    }

    public class MgInt16Property : MgNullableProperty
    {
        public MgInt16Property(string name, short value) : base(name, value) { }
        public short GetValue() { return (short)ObjectValue; }
    }

    public class MgDateTimeProperty : MgNullableProperty
    {
        public MgDateTimeProperty(string name, MgDateTime value) : base(name, value) { }
        public MgDateTime GetValue() { return (MgDateTime)ObjectValue; }
    }

    /// <summary>A property holding the features an insert returned.</summary>
    public class MgFeatureProperty : MgNullableProperty
    {
        public MgFeatureProperty(string name, MgFeatureReader value) : base(name, value) { }
        public MgFeatureReader GetValue() { return (MgFeatureReader)ObjectValue; }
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

    /// <summary>
    /// The coordinate system library is not here: the factory answers no coordinate system
    /// (NotSupportedException, as the other members the platform's server would answer).
    /// </summary>
    public class MgCoordinateSystemFactory : MgGuardDisposable
    {
        public MgCoordinateSystem CreateFromCode(string code) { throw new NotSupportedException("Coordinate system library: " + code); }
        public int ConvertWktToEpsgCode(string wkt) { throw new NotSupportedException("Coordinate system library"); }
        public MgCoordinateSystemCatalog GetCatalog() { throw new NotSupportedException("Coordinate system library"); }
        public MgCoordinateSystemTransform GetTransform(MgCoordinateSystem source, MgCoordinateSystem target) { throw new NotSupportedException("Coordinate system library"); }
    }

    public abstract class MgCoordinateSystemTransform : MgGuardDisposable
    {
        public abstract MgCoordinate Transform(double x, double y);
    }

    public abstract class MgCoordinateSystem : MgGuardDisposable
    {
        public abstract string Datum { get; }
        public abstract string Ellipsoid { get; }
        public abstract string CsCode { get; }
        public abstract string Description { get; }
        public abstract int GetUnitCode();
    }

    public abstract class MgCoordinateSystemCatalog : MgGuardDisposable
    {
        public abstract void GetUnitInformation();
    }
}
