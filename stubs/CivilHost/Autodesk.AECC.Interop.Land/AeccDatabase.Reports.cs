// Stand-in for the civil add-on's COM automation as its reports read it (Autodesk.AECC.Interop.Land):
// surfaces' descriptions, the drawing's ambient settings by object kind, alignments
// with their stations, geometry points and locations, profiles with their PVIs. Each object wraps
// a managed object of the civil stand-in.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Interop.Common;
using Autodesk.Civil.Land.DatabaseServices;
using CivilHost;
using DBObject = Autodesk.AutoCAD.DatabaseServices.DBObject;

namespace Autodesk.AECC.Interop.Land
{
    /// <summary>
    /// Builds the read-only views that reports use. Settings objects are filled once from the
    /// drawing's ambient settings, and that one set is handed to every object kind. Alignments work
    /// out stations, geometry points, locations and radii from the lengths of their parts'
    /// segments. Profiles list PVIs and compute each grade from the PVIs on either side. The site,
    /// siteless and profile collections query the drawing again each time they are read, keeping
    /// the members whose site or alignment id matches, with ObjectId.Null standing for alignments
    /// in no site.
    /// </summary>
    public enum AeccRoundingType { aeccRoundingNormal = 0, aeccRoundingUp = 1, aeccRoundingTruncate = 2, aeccRoundToNearestWhole = 3 }

    public enum AeccSignType { aeccSignTypeNegativeSign = 0, aeccSignTypeAlwaysSign = 1, aeccSignTypeNoSign = 2 }

    public enum AeccCoordinateUnitType { aeccCoordinateUnitFoot = 30, aeccCoordinateUnitMeter = 2 }

    public enum AeccGradeSlopeFormatType { aeccGradeSlopeFormatPercent = 0, aeccGradeSlopeFormatDecimal = 1, aeccGradeSlopeFormatRunRise = 2 }

    public enum AeccAngleUnitType { aeccAngleUnitTypeRadian = 0, aeccAngleUnitTypeDegree = 1, aeccAngleUnitTypeDMSDeg = 2 }

    public enum AeccFormatType { aeccFormatTypeNEZD = 0 }

    public enum AeccStationType { aeccStationTypeIncrement = 0, aeccStationTypeGeometryPoint = 1 }

    public enum AeccGeometryPointType
    {
        aeccGeometryPointTypeBeginOfAlignment = 0x101,
        aeccGeometryPointTypeEndOfAlignment = 0x102,
        aeccGeometryPointTypeTangentTangent = 0x103,
        aeccGeometryPointTypeTangentCurve = 0x104,
        aeccGeometryPointTypeCurveTangent = 0x105,
        aeccGeometryPointTypeCurveCurve = 0x106
    }

    public enum AeccAlignmentReturnValue { aeccAlignmentReturnValue1stRelationship = 0, aeccAlignmentReturnValueOffAlignment = 1 }

    public enum AeccProfileVerticalCurveType { aeccSag = 0, aeccCrest = 1, aeccProfileVerticlCurveTypeAsymmetric = 2 }

    public partial interface IAeccDatabase
    {
        AeccSurfaces Surfaces { get; }
    }

    public partial class AeccDatabase
    {
        public AeccAlignmentsSiteless AlignmentsSiteless { get { return new AeccAlignmentsSiteless(this); } }

        public AeccDatabaseSettings Settings { get { return new AeccDatabaseSettings(CivilDocument.Settings.DrawingSettings.AmbientSettings); } }
    }

    public partial class AeccSurface
    {
        public string Description { get { return ((TinSurface)Object).Description; } set { ((TinSurface)Object).Description = value; } }
    }

    /// <summary>A value of a setting, as COM properties hand them out.</summary>
    public sealed class AeccProperty<T>
    {
        internal AeccProperty(T value) { Value = value; }

        public T Value { get; set; }
    }

    /// <summary>The drawing's ambient settings; every object kind reads the same ones.</summary>
    public sealed class AeccDatabaseSettings
    {
        internal AeccDatabaseSettings(Autodesk.Civil.Settings.SettingsAmbient ambient) { GeneralSettings = AlignmentSettings = ProfileSettings = new AeccSettingsKind(ambient); }

        public AeccSettingsKind GeneralSettings { get; private set; }
        public AeccSettingsKind AlignmentSettings { get; private set; }
        public AeccSettingsKind ProfileSettings { get; private set; }
    }

    public sealed class AeccSettingsKind
    {
        internal AeccSettingsKind(Autodesk.Civil.Settings.SettingsAmbient ambient) { AmbientSettings = new AeccSettingsAmbientLand(ambient); }

        public AeccSettingsAmbientLand AmbientSettings { get; private set; }
    }

    public sealed class AeccSettingsAmbientLand
    {
        internal AeccSettingsAmbientLand(Autodesk.Civil.Settings.SettingsAmbient ambient)
        {
            CoordinateSettings = new AeccSettingsCoordinate(ambient.Coordinate.Precision.Value);
            DistanceSettings = new AeccSettingsDistance(ambient.Distance.Precision.Value);
            ElevationSettings = new AeccSettingsElevation(ambient.Elevation.Precision.Value);
            // Station precision is taken from the distance precision here, whereas the add-on has
            // a separate station setting in the drawing's ambient settings.
            StationSettings = new AeccSettingsStation(ambient.Distance.Precision.Value);
            // Grade and slope precision is fixed at 2 here, whereas the add-on reads it from the
            // drawing's grade/slope setting.
            GradeSlopeSettings = new AeccSettingsGradeSlope(2);
        }

        public AeccSettingsCoordinate CoordinateSettings { get; private set; }
        public AeccSettingsDistance DistanceSettings { get; private set; }
        public AeccSettingsElevation ElevationSettings { get; private set; }
        public AeccSettingsStation StationSettings { get; private set; }
        public AeccSettingsGradeSlope GradeSlopeSettings { get; private set; }
    }

    public interface IAeccSettingsDistance
    {
        AeccProperty<AeccCoordinateUnitType> Unit { get; }
        AeccProperty<int> Precision { get; }
        AeccProperty<AeccRoundingType> Rounding { get; }
        AeccProperty<AeccSignType> Sign { get; }
    }

    /// <summary>A linear setting: feet, the drawing's precision, normal rounding, negative sign.</summary>
    public class AeccSettingsDistance : IAeccSettingsDistance
    {
        internal AeccSettingsDistance(int precision)
        {
            // The unit is always feet here, whatever the drawing uses, whereas the add-on's linear
            // settings follow the drawing's ambient settings.
            Unit = new AeccProperty<AeccCoordinateUnitType>(AeccCoordinateUnitType.aeccCoordinateUnitFoot);
            Precision = new AeccProperty<int>(precision);
            Rounding = new AeccProperty<AeccRoundingType>(AeccRoundingType.aeccRoundingNormal);
            Sign = new AeccProperty<AeccSignType>(AeccSignType.aeccSignTypeNegativeSign);
        }

        public AeccProperty<AeccCoordinateUnitType> Unit { get; private set; }
        public AeccProperty<int> Precision { get; private set; }
        public AeccProperty<AeccRoundingType> Rounding { get; private set; }
        public AeccProperty<AeccSignType> Sign { get; private set; }
    }

    public sealed class AeccSettingsCoordinate : AeccSettingsDistance { internal AeccSettingsCoordinate(int precision) : base(precision) { } }

    public sealed class AeccSettingsElevation : AeccSettingsDistance { internal AeccSettingsElevation(int precision) : base(precision) { } }

    public sealed partial class AeccSettingsStation : AeccSettingsDistance { internal AeccSettingsStation(int precision) : base(precision) { } }

    public sealed class AeccSettingsGradeSlope : AeccSettingsDistance
    {
        internal AeccSettingsGradeSlope(int precision) : base(precision) { }

        public AeccProperty<AeccGradeSlopeFormatType> Format { get; } = new AeccProperty<AeccGradeSlopeFormatType>(AeccGradeSlopeFormatType.aeccGradeSlopeFormatPercent);
    }

    public sealed class AeccAlignmentStation
    {
        internal AeccAlignmentStation(double station, AeccGeometryPointType type) { Station = station; GeometryPointType = type; }

        public double Station { get; private set; }
        public AeccGeometryPointType GeometryPointType { get; private set; }
    }

    /// <summary>A list of automation objects, read by index or in a loop.</summary>
    public abstract class AeccList<T> : IEnumerable
    {
        internal AeccList(IEnumerable<T> items) { Items = items.ToList(); }

        internal List<T> Items { get; private set; }

        public int Count { get { return Items.Count; } }

        public T Item(int index) { return Items[index]; }

        public IEnumerator GetEnumerator() { return Items.GetEnumerator(); }
    }

    public sealed class AeccAlignmentStations : AeccList<AeccAlignmentStation>
    {
        internal AeccAlignmentStations(List<AeccAlignmentStation> stations) : base(stations) { }
    }

    public interface IAeccAlignment
    {
        string Name { get; }
        string Description { get; }
        double StartingStation { get; }
        double EndingStation { get; }
        double StationIndexIncrement { get; }
        AeccSampleLineGroups SampleLineGroups { get; }
        AeccProfiles Profiles { get; }
        string GetStationStringWithEquations(double station);
    }

    public partial class AeccAlignment : QuadatorEntity, IAeccAlignment
    {
        internal AeccAlignment(ObjectId id) : base(id) { }

        internal Alignment Alignment { get { return (Alignment)Object; } }

        internal AeccDatabase Database { get { return new AeccDatabase(Id.Database); } }

        public AeccProfiles Profiles { get { return new AeccProfiles(Database, Id); } }

        public string Name { get { return Alignment.Name; } }

        /// <summary>
        /// The description is kept only in this wrapper and starts empty; because every read makes
        /// a new wrapper, a value set here is lost, whereas the add-on reads and writes the
        /// alignment's own description.
        /// </summary>
        public string Description { get; set; } = "";

        public double StartingStation { get { return Alignment.StartingStation; } }

        public double EndingStation { get { return Alignment.EndingStation; } }

        /// <summary>Stations at each multiple of the increment, or at the geometry points
        /// (start, end, and where two entities meet).</summary>
        public AeccAlignmentStations GetStations(AeccStationType type, double increment, double tolerance)
        {
            List<AeccAlignmentStation> result = new List<AeccAlignmentStation>();
            if (type == AeccStationType.aeccStationTypeIncrement)
            {
                for (double s = Math.Ceiling(StartingStation / increment - 1e-9) * increment; s <= EndingStation + 1e-9; s += increment)
                    result.Add(new AeccAlignmentStation(s, 0));
                return new AeccAlignmentStations(result);
            }
            List<Alignment.Part> parts = Alignment.Parts;
            double station = StartingStation;
            result.Add(new AeccAlignmentStation(station, AeccGeometryPointType.aeccGeometryPointTypeBeginOfAlignment));
            for (int i = 0; i < parts.Count - 1; i++)
            {
                station += parts[i].Segment.Length;
                bool arc = parts[i].Segment.IsArc, nextArc = parts[i + 1].Segment.IsArc;
                result.Add(new AeccAlignmentStation(station, arc
                    ? (nextArc ? AeccGeometryPointType.aeccGeometryPointTypeCurveCurve : AeccGeometryPointType.aeccGeometryPointTypeCurveTangent)
                    : (nextArc ? AeccGeometryPointType.aeccGeometryPointTypeTangentCurve : AeccGeometryPointType.aeccGeometryPointTypeTangentTangent)));
            }
            result.Add(new AeccAlignmentStation(EndingStation, AeccGeometryPointType.aeccGeometryPointTypeEndOfAlignment));
            return new AeccAlignmentStations(result);
        }

        private Segment SegmentAt(double station)
        {
            double along = station - StartingStation;
            foreach (Alignment.Part part in Alignment.Parts)
            {
                if (along <= part.Segment.Length + 1e-8)
                    return part.Segment;
                along -= part.Segment.Length;
            }
            return Alignment.Parts[Alignment.Parts.Count - 1].Segment;
        }

        /// <summary>The point at a station and offset and the bearing there (radians clockwise
        /// from north); off the alignment nothing is set.</summary>
        public AeccAlignmentReturnValue PointLocationEx(double station, double offset, double tolerance, out double easting, out double northing, out double bearing)
        {
            easting = northing = bearing = 0;
            if (Alignment.Parts.Count == 0 || station < StartingStation - 1e-8 || station > EndingStation + 1e-8)
                return AeccAlignmentReturnValue.aeccAlignmentReturnValueOffAlignment;
            Alignment.PointLocation(station, offset, ref easting, ref northing);
            double x = 0, y = 0;
            Alignment.PointLocation(Math.Min(station + 1e-4, EndingStation), 0, ref x, ref y);
            double x0 = 0, y0 = 0;
            Alignment.PointLocation(Math.Min(station + 1e-4, EndingStation) - 1e-4, 0, ref x0, ref y0);
            bearing = Math.Atan2(x - x0, y - y0);
            if (bearing < 0)
                bearing += 2 * Math.PI;
            return AeccAlignmentReturnValue.aeccAlignmentReturnValue1stRelationship;
        }

        /// <summary>The radius at a station: an arc's, else (on a tangent) a huge number.</summary>
        public double get_InstantaneousRadius(double station)
        {
            Segment segment = SegmentAt(station);
            return segment.IsArc ? segment.Radius : 1e20;
        }

        /// <summary>The station as the add-on writes it: hundreds, "+", the rest (no equations in
        /// the stand-in).</summary>
        public string GetStationStringWithEquations(double station)
        {
            int precision = Autodesk.Civil.ApplicationServices.CivilDocument.GetCivilDocument(Id.Database).Settings.DrawingSettings.AmbientSettings.Distance.Precision.Value;
            double rounded = Math.Round(station, precision);
            double hundreds = Math.Floor(Math.Abs(rounded) / 100);
            string rest = (Math.Abs(rounded) - hundreds * 100).ToString("00." + new string('0', precision), CultureInfo.InvariantCulture).TrimEnd('.');
            return (rounded < 0 ? "-" : "") + hundreds.ToString(CultureInfo.InvariantCulture) + "+" + rest;
        }
    }

    /// <summary>A PVI with the grades of the tangents before and after it (0 at the ends).</summary>
    public class AeccProfilePVI
    {
        internal AeccProfilePVI(ProfilePVI pvi) { Station = pvi.Station; Elevation = pvi.Elevation; }

        public double Station { get; private set; }
        public double Elevation { get; private set; }
        public double GradeIn { get; internal set; }
        public double GradeOut { get; internal set; }
    }

    /// <summary>A PVI with a vertical curve; the stand-in's profiles have none.</summary>
    public class AeccProfilePVICurve : AeccProfilePVI
    {
        internal AeccProfilePVICurve(ProfilePVI pvi) : base(pvi) { }

        public AeccProfilePVICurveType EntityType { get; internal set; }
        public double BeginStation { get; internal set; }
        public double EndStation { get; internal set; }
        public double BeginElevation { get; internal set; }
        public double EndElevation { get; internal set; }
        public double HighPointStation { get; internal set; }
        public double LowPointStation { get; internal set; }
        public double HighPointElevation { get; internal set; }
        public double LowPointElevation { get; internal set; }
        public double GradeChange { get; internal set; }
        public double CurveLength { get; internal set; }
        public AeccProfileVerticalCurveType VerticalCurveType { get; internal set; }
    }

    public sealed class AeccProfilePVIs : AeccList<AeccProfilePVI>
    {
        internal AeccProfilePVIs(Profile profile) : base(profile.PVIs.Cast<ProfilePVI>().Select(p => new AeccProfilePVI(p)))
        {
            for (int i = 1; i < Items.Count; i++)
                Items[i - 1].GradeOut = Items[i].GradeIn = (Items[i].Elevation - Items[i - 1].Elevation) / (Items[i].Station - Items[i - 1].Station);
        }
    }

    public interface IAeccProfile
    {
        string Name { get; }
    }

    public partial class AeccProfile : QuadatorEntity, IAeccProfile
    {
        internal AeccProfile(ObjectId id) : base(id) { }

        internal Profile Profile { get { return (Profile)Object; } }

        public string Name { get { return Profile.Name; } }

        public AeccProfilePVIs PVIs { get { return new AeccProfilePVIs(Profile); } }

        public AeccAlignment Alignment { get { return new AeccAlignment(Profile.AlignmentId); } }

        public double ElevationAt(double station) { return Profile.ElevationAt(station); }
    }
}

namespace Autodesk.AECC.Interop.Land
{
    /// <summary>The alignments of a site, or (siteless) those in no site.</summary>
    public class AeccAlignmentsSite : AeccCollection<AeccAlignment>
    {
        private readonly ObjectId siteId;

        internal AeccAlignmentsSite(AeccDatabase database, ObjectId siteId) : base(database) { this.siteId = siteId; }

        internal override IList<AeccAlignment> Members
        {
            get { return Objects.All<Alignment>(Database.Database).Where(a => a.SiteId == siteId).Select(a => new AeccAlignment(a.ObjectId)).ToList(); }
        }

        internal override string NameOf(AeccAlignment member) { return member.Name; }
    }

    public sealed class AeccAlignmentsSiteless : AeccAlignmentsSite
    {
        internal AeccAlignmentsSiteless(AeccDatabase database) : base(database, ObjectId.Null) { }
    }

    public partial class AeccSite
    {
        public AeccAlignmentsSite Alignments { get { return new AeccAlignmentsSite(database, Id); } }
    }

    public sealed class AeccProfiles : AeccCollection<AeccProfile>
    {
        private readonly ObjectId alignmentId;

        internal AeccProfiles(AeccDatabase database, ObjectId alignmentId) : base(database) { this.alignmentId = alignmentId; }

        internal override IList<AeccProfile> Members
        {
            get { return Objects.All<Profile>(Database.Database).Where(p => p.AlignmentId == alignmentId).Select(p => new AeccProfile(p.ObjectId)).ToList(); }
        }

        internal override string NameOf(AeccProfile member) { return member.Name; }
    }
}
