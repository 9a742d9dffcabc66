// Stand-in for the civil add-on's COM automation of corridors (Autodesk.AECC.Interop.Roadway) as
// its reports read them: the roadway document and database, corridors, baselines with one region,
// and at each station an applied assembly whose calculated points are the baseline's codes, at
// their offset and height from the baseline. The stand-in's assemblies have no links or shapes.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Interop.Common;
using Autodesk.Civil.DatabaseServices;
using Autodesk.Civil.Land.DatabaseServices;
using CivilHost;

namespace Autodesk.AECC.Interop.Roadway
{
    /// <summary>A drawing with its corridors, as the roadway automation gives it.</summary>
    public class AeccRoadwayDatabase : AeccDatabase
    {
        internal AeccRoadwayDatabase(Database database) : base(database) { }

        public AeccCorridors Corridors { get { return new AeccCorridors(this); } }
    }

    public class AeccRoadwayDocument : AeccRoadwayDatabase
    {
        internal AeccRoadwayDocument(Database database) : base(database) { }

        public static AeccRoadwayDocument Of(object quadatorDatabase) { return new AeccRoadwayDocument(((QuadatorDatabase)quadatorDatabase).Database); }

        public new AeccRoadwayDatabase Database { get { return new AeccRoadwayDatabase(base.Database); } }

        public string Name { get { return new Autodesk.AECC.Interop.UiLand.AeccApplication().ActiveDocument.Name; } }
    }

    public interface IAeccCorridor
    {
        string Name { get; }
        AeccBaselines Baselines { get; }
    }

    public class AeccCorridor : QuadatorEntity, IAeccCorridor
    {
        internal AeccCorridor(ObjectId id) : base(id) { }

        private Corridor Corridor { get { return (Corridor)Object; } }

        public string Name { get { return Corridor.Name; } }

        public AeccBaselines Baselines { get { return new AeccBaselines(Corridor.BaselineList.Select(b => new AeccBaseline(b)).ToList()); } }
    }

    public sealed class AeccCorridors : AeccCollection<AeccCorridor>
    {
        internal AeccCorridors(AeccDatabase database) : base(database) { }

        internal override IList<AeccCorridor> Members { get { return Objects.All<Corridor>(Database.Database).Select(c => new AeccCorridor(c.ObjectId)).ToList(); } }

        internal override string NameOf(AeccCorridor member) { return member.Name; }
    }

    public interface IAeccBaseline
    {
        AeccAlignment Alignment { get; }
        AeccProfile Profile { get; }
        double StartStation { get; }
        double EndStation { get; }
        AeccBaselineRegions BaselineRegions { get; }
        AeccAppliedAssembly this[double station] { get; }
    }

    public class AeccBaseline : IAeccBaseline
    {
        private readonly Baseline baseline;

        internal AeccBaseline(Baseline baseline) { this.baseline = baseline; }

        public AeccAlignment Alignment { get { return new AeccAlignment(baseline.AlignmentId); } }

        public AeccProfile Profile { get { return new AeccProfile(baseline.ProfileId); } }

        public double StartStation { get { return baseline.StartStation; } }

        public double EndStation { get { return baseline.EndStation; } }

        public AeccBaselineRegions BaselineRegions { get { return new AeccBaselineRegions(new List<AeccBaselineRegion> { new AeccBaselineRegion(baseline) }); } }

        /// <summary>The assembly applied at a station of the baseline.</summary>
        public AeccAppliedAssembly this[double station] { get { return new AeccAppliedAssembly(baseline, station); } }
    }

    public sealed class AeccBaselines : AeccList<AeccBaseline>
    {
        internal AeccBaselines(List<AeccBaseline> items) : base(items) { }
    }

    /// <summary>The one region of a stand-in baseline: an applied assembly at each sampled station.</summary>
    public class AeccBaselineRegion
    {
        private readonly Baseline baseline;

        internal AeccBaselineRegion(Baseline baseline) { this.baseline = baseline; }

        public IEnumerable AppliedAssemblies { get { return baseline.Stations().Select(s => new AeccAppliedAssembly(baseline, s)).ToList(); } }
    }

    public sealed class AeccBaselineRegions : AeccList<AeccBaselineRegion>
    {
        internal AeccBaselineRegions(List<AeccBaselineRegion> regions) : base(regions) { }
    }

    /// <summary>The assembly at one station: a calculated point per code.</summary>
    public class AeccAppliedAssembly
    {
        private readonly Baseline baseline;
        private readonly double station;

        internal AeccAppliedAssembly(Baseline baseline, double station)
        {
            this.baseline = baseline;
            this.station = station;
        }

        public AeccCalculatedPoints GetPoints()
        {
            return new AeccCalculatedPoints(baseline.Codes.Select(c => new AeccCalculatedPoint(c.Name, station, c.Offset, c.Elevation)).ToList());
        }

        public AeccCalculatedPoints GetPointsByCode(string code) { return new AeccCalculatedPoints(GetPoints().Cast<AeccCalculatedPoint>().Where(p => p.CorridorCodes.Contains(code)).ToList()); }

        public AeccCalculatedLinks GetLinks() { return new AeccCalculatedLinks(); }

        public AeccCalculatedLinks GetLinksByCode(string code) { return new AeccCalculatedLinks(); }

        public AeccCalculatedShapes GetShapes() { return new AeccCalculatedShapes(); }

        public AeccCalculatedShapes GetShapesByCode(string code) { return new AeccCalculatedShapes(); }
    }

    public class AeccCalculatedPoint
    {
        private readonly double station, offset, height;

        internal AeccCalculatedPoint(string code, double station, double offset, double height)
        {
            CorridorCodes = new[] { code };
            this.station = station;
            this.offset = offset;
            this.height = height;
        }

        public string[] CorridorCodes { get; private set; }

        /// <summary>Station, offset and elevation of the point from the baseline (its alignment and profile).</summary>
        public object GetStationOffsetElevationToBaseline() { return new object[] { station, offset, height }; }
    }

    public sealed class AeccCalculatedPoints : AeccList<AeccCalculatedPoint>
    {
        internal AeccCalculatedPoints(List<AeccCalculatedPoint> items) : base(items) { }
    }

    public class AeccCalculatedLink
    {
        public string[] CorridorCodes { get; } = new string[0];

        public AeccCalculatedPoints CalculatedPoints { get; } = new AeccCalculatedPoints(new List<AeccCalculatedPoint>());
    }

    public sealed class AeccCalculatedLinks : AeccList<AeccCalculatedLink>
    {
        internal AeccCalculatedLinks() : base(new AeccCalculatedLink[0]) { }
    }

    public class AeccCalculatedShape
    {
        public string[] CorridorCodes { get; } = new string[0];

        public AeccCalculatedLinks CalculatedLinks { get { return new AeccCalculatedLinks(); } }
    }

    public sealed class AeccCalculatedShapes : AeccList<AeccCalculatedShape>
    {
        internal AeccCalculatedShapes() : base(new AeccCalculatedShape[0]) { }
    }
}
