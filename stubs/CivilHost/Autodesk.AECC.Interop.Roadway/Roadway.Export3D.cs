// Stand-in for the civil add-on's COM automation of corridors (Autodesk.AECC.Interop.Roadway:
// corridors, baselines, regions, assemblies and subassemblies, applied assemblies with their
// calculated points, links and shapes, corridor feature lines), computed from the stand-in's
// corridors: a baseline has one region over its whole length, and its assembly is the baseline's
// coded points. The points at offsets of 0 and more make the subassembly "(Right)", those at 0
// and less "(Left)", each from the baseline outward; neighbouring points are joined by links coded
// Top (the assembly's finished surface). At each sampled station the assembly is applied once.
// The stand-in's corridors have no offset baselines and no shapes. A baseline's alignment and
// profile are the land automation's; the reports' views of the same objects are in Roadway.Reports.cs.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.DatabaseServices;
using Autodesk.Civil.Land.DatabaseServices;
using CivilHost;

namespace Autodesk.AECC.Interop.Roadway
{
    public enum AeccCorridorBaselineType
    {
        aeccCorridorBaselineTypeBaseline = 0,
        aeccCorridorBaselineTypeOffsetBaseline = 1,
        aeccCorridorBaselineTypeHardcodedOffsetBaseline = 2
    }

    public enum AeccSubassemblyGeometryGenerateMode { aeccSubassemblyDotNET = 0, aeccSubassemblyMacro = 1 }

    /// <summary>A read-only collection, read by index.</summary>
    public class AeccItems<T> : IEnumerable
    {
        private readonly IList<T> items;

        internal AeccItems(IEnumerable<T> items) { this.items = items.ToList(); }

        public int Count { get { return items.Count; } }

        public T Item(int index) { return items[index]; }

        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }

    public interface IAeccCalculatedPoints : IEnumerable { int Count { get; } IAeccCalculatedPoint Item(int index); }
    public interface IAeccCalculatedLinks : IEnumerable { int Count { get; } IAeccCalculatedLink Item(int index); }
    public interface IAeccCalculatedShapes : IEnumerable { int Count { get; } IAeccCalculatedShape Item(int index); }

    public sealed class AeccCalculatedPoints : AeccItems<IAeccCalculatedPoint>, IAeccCalculatedPoints
    {
        internal AeccCalculatedPoints(IEnumerable<IAeccCalculatedPoint> items) : base(items) { }
    }

    public sealed class AeccCalculatedLinks : AeccItems<IAeccCalculatedLink>, IAeccCalculatedLinks
    {
        internal AeccCalculatedLinks(IEnumerable<IAeccCalculatedLink> items) : base(items) { }
    }

    public sealed class AeccCalculatedShapes : AeccItems<IAeccCalculatedShape>, IAeccCalculatedShapes
    {
        internal AeccCalculatedShapes(IEnumerable<IAeccCalculatedShape> items) : base(items) { }
    }

    public interface IAeccCorridor
    {
        string Name { get; }
        string DisplayName { get; }
        string Handle { get; }
        string Description { get; }
        string Layer { get; }
        bool OutOfDate { get; }
        string CodeSetStyleName { get; }
        double MaximumTriangleSideLength { get; }
        AeccItems<IAeccFeatureLineCodeInfo> FeatureLineCodeInfos { get; }
        AeccBaselines Baselines { get; }
    }

    public interface IAeccFeatureLineCodeInfo
    {
        string CodeName { get; }
        bool IsConnect { get; }
        bool IsDraw { get; }
    }

    public interface IAeccBaseBaseline
    {
        AeccCorridorBaselineType Type { get; }
        AeccAlignment Alignment { get; }
        AeccProfile Profile { get; }
        double StartStation { get; }
        double EndStation { get; }
        double[] GetSortedStations();
        /// <summary>Station, offset and elevation above the profile to x, y, z.</summary>
        object StationOffsetElevationToXYZ(double[] stationOffsetElevation);
    }

    public partial interface IAeccBaseline : IAeccBaseBaseline
    {
        bool IsProcessed { get; }
        AeccItems<IAeccBaselineRegion> BaselineRegions { get; }
        IAeccBaselineFeatureLines MainBaselineFeatureLines { get; }
        AeccItems<IAeccBaselineFeatureLines> OffsetBaselineFeatureLinesCol { get; }
        IAeccAppliedAssembly get_AppliedAssembly(double station);
    }

    public interface IAeccOffsetBaseline : IAeccBaseBaseline
    {
        string Name { get; }
        double StartStationOnMainBaseline { get; }
        double EndStationOnMainBaseline { get; }
        IAeccBaselineFeatureLines RelatedOffsetBaselineFeatureLines { get; }
    }

    public interface IAeccHardcodedOffsetBaseline : IAeccBaseBaseline
    {
        string Name { get; }
        object OffsetElevationFromMainBaseline { get; }
        IAeccBaselineFeatureLines RelatedOffsetBaselineFeatureLines { get; }
    }

    public interface IAeccBaselineFeatureLines
    {
        string[] CodeNames { get; }
        string HardcodedOffsetBaselineName { get; }
        bool IsMainBaseline { get; }
        IAeccFeatureLinesCol FeatureLinesCol { get; }
    }

    public interface IAeccFeatureLinesCol
    {
        string[] CodeNames { get; }
        int Count { get; }
        IAeccFeatureLines Item(int index);
    }

    public interface IAeccFeatureLines
    {
        IAeccFeatureLineCodeInfo FeatureLineCodeInfo { get; }
        int Count { get; }
        IAeccFeatureLine Item(int index);
    }

    public interface IAeccFeatureLine
    {
        string CodeName { get; }
        AeccItems<IAeccFeatureLinePoint> FeatureLinePoints { get; }
    }

    public interface IAeccFeatureLinePoint
    {
        bool IsBreak { get; }
        double Station { get; }
        object XYZ { get; }
    }

    public interface IAeccBaselineRegion
    {
        double StartStation { get; }
        double EndStation { get; }
        double[] GetSortedStations();
        double[] GetAdditionalStations();
        IAeccAssembly AssemblyDbEntity { get; }
        AeccBaseBaselines OffsetBaselines { get; }
        AeccAppliedAssemblies AppliedAssemblies { get; }
    }

    public interface IAeccAssembly
    {
        string Name { get; }
        string DisplayName { get; }
        string Description { get; }
        string Layer { get; }
        string Handle { get; }
        string CodeSetStyleName { get; }
    }

    public interface IAeccSubassembly
    {
        string Name { get; }
        string DisplayName { get; }
        string CodeSetStyleName { get; }
        bool DefaultLoopInLayoutMode { get; }
        double DefaultLoopOffsetInLayoutMode { get; }
        bool UseEmbeddedProject { get; }
        AeccSubassemblyGeometryGenerateMode GeometryGenerateMode { get; }
        string Material { get; }
        string ContentLocation { get; }
        string DotNetAssemblyName { get; }
        string DotNetClassName { get; }
        string MacroName { get; }
        string MacroProject { get; }
        IAeccAssembly Assembly { get; }
        AeccItems<IAeccRoadwayPoint> Points { get; }
        AeccItems<IAeccRoadwayLink> Links { get; }
        AeccItems<IAeccRoadwayShape> Shapes { get; }
    }

    public interface IAeccRoadwayPoint
    {
        long Index { get; }
        double Station { get; }
        double Offset { get; }
        double Elevation { get; }
        bool IsLoopPoint { get; }
        AeccItems<string> RoadwayCodes { get; }
    }

    public interface IAeccRoadwayLink
    {
        long Index { get; }
        AeccItems<string> RoadwayCodes { get; }
        AeccItems<IAeccRoadwayPoint> Points { get; }
    }

    public interface IAeccRoadwayShape
    {
        long Index { get; }
        AeccItems<string> RoadwayCodes { get; }
        AeccItems<IAeccRoadwayLink> Links { get; }
    }

    public interface IAeccAppliedAssembly
    {
        AeccAppliedSubassemblies AppliedSubassemblies { get; }
        IAeccCalculatedPoints GetPoints();
        IAeccCalculatedLinks GetLinks();
        IAeccCalculatedShapes GetShapes();
    }

    public interface IAeccAppliedSubassembly
    {
        IAeccSubassembly SubassemblyDbEntity { get; }
        IAeccBaseBaseline BaselineHookedTo { get; }
        object OriginStationOffsetElevationToBaseline { get; }
        IAeccCalculatedPoints CalculatedPoints { get; }
        IAeccCalculatedLinks CalculatedLinks { get; }
        IAeccCalculatedShapes CalculatedShapes { get; }
    }

    public interface IAeccCalculatedPoint
    {
        AeccItems<string> CorridorCodes { get; }
        object StationOffsetElevationToSubassembly { get; }
        object NormalToSubassembly { get; }
        IAeccAppliedSubassembly SubassemblyBelongedTo { get; }
        object GetStationOffsetElevationToBaseline();
        object GetNormalToBaseline();
    }

    public interface IAeccCalculatedLink
    {
        bool DrawOverride { get; }
        AeccItems<string> CorridorCodes { get; }
        IAeccCalculatedPoints CalculatedPoints { get; }
    }

    public interface IAeccCalculatedShape
    {
        AeccItems<string> CorridorCodes { get; }
        IAeccCalculatedLinks CalculatedLinks { get; }
        double GetArea();
    }

    public sealed class AeccBaseBaselines : AeccItems<IAeccBaseBaseline>
    {
        internal AeccBaseBaselines() : base(new IAeccBaseBaseline[0]) { }

        public string[] OffsetBaselineNames { get { return new string[0]; } }
    }

    public sealed class AeccAppliedAssemblies : AeccItems<IAeccAppliedAssembly>
    {
        internal AeccAppliedAssemblies(IEnumerable<AeccAppliedAssembly> items) : base(items.Cast<IAeccAppliedAssembly>())
        {
            Stations = items.Select(a => a.Station).ToArray();
        }

        public double[] Stations { get; private set; }
    }

    public sealed class AeccAppliedSubassemblies : AeccItems<IAeccAppliedSubassembly>
    {
        internal AeccAppliedSubassemblies(IEnumerable<IAeccAppliedSubassembly> items) : base(items) { }

        /// <summary>The stand-in's subassemblies are not drawing objects of their own.</summary>
        public int[] ObjectIds { get { return new int[Count]; } }
    }

    public class AeccCorridor : IAeccCorridor
    {
        private readonly ObjectId id;

        internal AeccCorridor(ObjectId id) { this.id = id; }

        internal Corridor Corridor { get { return Objects.Get<Corridor>(id); } }

        public string Name { get { return Corridor.Name; } }
        public string DisplayName { get { return Corridor.Name; } }
        public string Handle { get { return id.Handle.ToString(); } }
        /// <summary>
        /// Always empty in this stub; Civil 3D returns the description stored with the corridor.
        /// </summary>
        public string Description { get { return ""; } }
        public string Layer { get { return Corridor.Layer; } }

        /// <summary>The stand-in's corridors are rebuilt whenever they are read.</summary>
        public bool OutOfDate { get { return false; } }

        /// <summary>
        /// A fixed name in this stub, whatever the corridor's settings; Civil 3D returns the name
        /// of the code set style assigned to the corridor.
        /// </summary>
        public string CodeSetStyleName { get { return "Standard"; } }

        /// <summary>The longest link between two stations of its baselines.</summary>
        public double MaximumTriangleSideLength { get { return Corridor.BaselineList.Select(b => b.Frequency).DefaultIfEmpty().Max(); } }

        public AeccItems<IAeccFeatureLineCodeInfo> FeatureLineCodeInfos
        {
            get { return new AeccItems<IAeccFeatureLineCodeInfo>(Corridor.BaselineList.SelectMany(b => b.Codes).Select(c => c.Name).Distinct().Select(n => new AeccFeatureLineCodeInfo(n))); }
        }

        public AeccBaselines Baselines
        {
            get { return new AeccBaselines(Corridor.BaselineList.Select((b, i) => new AeccBaseline(this, i))); }
        }

        internal AeccAssembly Assembly { get { return new AeccAssembly(this); } }
    }

    public sealed class AeccFeatureLineCodeInfo : IAeccFeatureLineCodeInfo
    {
        internal AeccFeatureLineCodeInfo(string codeName) { CodeName = codeName; }

        public string CodeName { get; private set; }

        /// <summary>Each code's points are joined into a feature line and drawn.</summary>
        public bool IsConnect { get { return true; } }
        public bool IsDraw { get { return true; } }
    }

    public sealed class AeccAssembly : IAeccAssembly
    {
        private readonly AeccCorridor corridor;

        internal AeccAssembly(AeccCorridor corridor) { this.corridor = corridor; }

        public string Name { get { return corridor.Name + " Assembly"; } }
        public string DisplayName { get { return Name; } }
        /// <summary>
        /// Always empty here; in Civil 3D an assembly keeps its own description.
        /// </summary>
        public string Description { get { return ""; } }
        public string Layer { get { return corridor.Layer; } }
        /// <summary>
        /// The assembly borrows the corridor's handle and layer, and takes its name from the
        /// corridor's; in Civil 3D an assembly is a separate drawing object with a name, layer and
        /// handle of its own.
        /// </summary>
        public string Handle { get { return corridor.Handle; } }
        public string CodeSetStyleName { get { return corridor.CodeSetStyleName; } }

        /// <summary>Right, then left; a side without points has no subassembly.</summary>
        internal IEnumerable<AeccSubassembly> Subassemblies
        {
            get { return new[] { false, true }.Select(left => new AeccSubassembly(corridor, left)).Where(s => s.Codes.Count > 0); }
        }
    }

    public sealed class AeccSubassembly : IAeccSubassembly
    {
        private readonly AeccCorridor corridor;

        internal AeccSubassembly(AeccCorridor corridor, bool left)
        {
            this.corridor = corridor;
            IsLeft = left;
        }

        internal bool IsLeft { get; private set; }

        /// <summary>The side's coded points of the first baseline, from the baseline outward.</summary>
        internal IList<Baseline.Code> Codes
        {
            get
            {
                List<Baseline> baselines = corridor.Corridor.BaselineList;
                IEnumerable<Baseline.Code> codes = baselines.Count == 0 ? new Baseline.Code[0] : baselines[0].Codes;
                return IsLeft ? codes.Where(c => c.Offset <= 0).OrderByDescending(c => c.Offset).ToList() : codes.Where(c => c.Offset >= 0).OrderBy(c => c.Offset).ToList();
            }
        }

        public string Name { get { return corridor.Name + " Assembly - " + (IsLeft ? "(Left)" : "(Right)"); } }
        public string DisplayName { get { return Name; } }
        public string CodeSetStyleName { get { return corridor.CodeSetStyleName; } }
        public bool DefaultLoopInLayoutMode { get { return false; } }
        public double DefaultLoopOffsetInLayoutMode { get { return 0; } }
        public bool UseEmbeddedProject { get { return false; } }
        public AeccSubassemblyGeometryGenerateMode GeometryGenerateMode { get { return AeccSubassemblyGeometryGenerateMode.aeccSubassemblyDotNET; } }
        public string Material { get { return "ByLayer"; } }
        public string ContentLocation { get { return ""; } }
        /// <summary>
        /// These name the stub's own assembly and class; Civil 3D reports the .NET assembly and
        /// class that implement the subassembly.
        /// </summary>
        public string DotNetAssemblyName { get { return typeof(AeccSubassembly).Assembly.GetName().Name; } }
        public string DotNetClassName { get { return typeof(AeccSubassembly).FullName; } }
        public string MacroName { get { return ""; } }
        public string MacroProject { get { return ""; } }
        public IAeccAssembly Assembly { get { return corridor.Assembly; } }

        /// <summary>The points at station 0 of the subassembly's own layout.</summary>
        public AeccItems<IAeccRoadwayPoint> Points
        {
            get { return new AeccItems<IAeccRoadwayPoint>(Codes.Select((c, i) => new AeccRoadwayPoint(i, c))); }
        }

        public AeccItems<IAeccRoadwayLink> Links
        {
            get
            {
                IList<Baseline.Code> codes = Codes;
                return new AeccItems<IAeccRoadwayLink>(Enumerable.Range(1, Math.Max(0, codes.Count - 1))
                    .Select(i => new AeccRoadwayLink(i - 1, new AeccRoadwayPoint(i - 1, codes[i - 1]), new AeccRoadwayPoint(i, codes[i]))));
            }
        }

        public AeccItems<IAeccRoadwayShape> Shapes { get { return new AeccItems<IAeccRoadwayShape>(new IAeccRoadwayShape[0]); } }
    }

    public sealed class AeccRoadwayPoint : IAeccRoadwayPoint
    {
        private readonly Baseline.Code code;

        internal AeccRoadwayPoint(long index, Baseline.Code code)
        {
            Index = index;
            this.code = code;
        }

        public long Index { get; private set; }
        public double Station { get { return 0; } }
        public double Offset { get { return code.Offset; } }
        public double Elevation { get { return code.Elevation; } }
        public bool IsLoopPoint { get { return false; } }
        public AeccItems<string> RoadwayCodes { get { return new AeccItems<string>(new[] { code.Name }); } }
    }

    public sealed class AeccRoadwayLink : IAeccRoadwayLink
    {
        internal const string TopCode = "Top";

        private readonly IAeccRoadwayPoint[] points;

        internal AeccRoadwayLink(long index, params IAeccRoadwayPoint[] points)
        {
            Index = index;
            this.points = points;
        }

        public long Index { get; private set; }
        public AeccItems<string> RoadwayCodes { get { return new AeccItems<string>(new[] { TopCode }); } }
        public AeccItems<IAeccRoadwayPoint> Points { get { return new AeccItems<IAeccRoadwayPoint>(points); } }
    }

    public partial class AeccBaseline : IAeccBaseline
    {
        private readonly AeccCorridor corridor;
        private readonly int index;

        internal AeccBaseline(AeccCorridor corridor, int index)
        {
            this.corridor = corridor;
            this.index = index;
        }

        internal AeccCorridor Corridor { get { return corridor; } }

        internal Baseline Baseline { get { return corridor.Corridor.BaselineList[index]; } }

        public AeccCorridorBaselineType Type { get { return AeccCorridorBaselineType.aeccCorridorBaselineTypeBaseline; } }
        public AeccAlignment Alignment { get { return new AeccAlignment(Baseline.AlignmentId); } }
        public AeccProfile Profile { get { return new AeccProfile(Baseline.ProfileId); } }
        public double StartStation { get { return Baseline.StartStation; } }
        public double EndStation { get { return Baseline.EndStation; } }
        public double[] GetSortedStations() { return Baseline.Stations().ToArray(); }

        /// <summary>Processed when its alignment and profile overlap.</summary>
        public bool IsProcessed { get { return EndStation > StartStation; } }

        public object StationOffsetElevationToXYZ(double[] stationOffsetElevation)
        {
            double x = 0, y = 0;
            Objects.Get<Alignment>(Baseline.AlignmentId).PointLocation(stationOffsetElevation[0], stationOffsetElevation[1], ref x, ref y);
            return new[] { x, y, Objects.Get<Profile>(Baseline.ProfileId).ElevationAt(stationOffsetElevation[0]) + stationOffsetElevation[2] };
        }

        /// <summary>The unit vector in plan across the baseline, toward positive offsets.</summary>
        internal double[] Normal(double station)
        {
            double[] at = (double[])StationOffsetElevationToXYZ(new[] { station, 0.0, 0.0 });
            double[] off = (double[])StationOffsetElevationToXYZ(new[] { station, 1.0, 0.0 });
            return new[] { off[0] - at[0], off[1] - at[1], 0.0 };
        }

        public AeccItems<IAeccBaselineRegion> BaselineRegions { get { return new AeccItems<IAeccBaselineRegion>(new[] { new AeccBaselineRegion(this) }); } }

        public IAeccAppliedAssembly get_AppliedAssembly(double station) { return new AeccAppliedAssembly(this, station); }

        public IAeccBaselineFeatureLines MainBaselineFeatureLines { get { return new AeccBaselineFeatureLines(this); } }

        public AeccItems<IAeccBaselineFeatureLines> OffsetBaselineFeatureLinesCol { get { return new AeccItems<IAeccBaselineFeatureLines>(new IAeccBaselineFeatureLines[0]); } }
    }

    public sealed class AeccBaselineRegion : IAeccBaselineRegion
    {
        private readonly AeccBaseline baseline;

        internal AeccBaselineRegion(AeccBaseline baseline) { this.baseline = baseline; }

        public double StartStation { get { return baseline.StartStation; } }
        public double EndStation { get { return baseline.EndStation; } }
        public double[] GetSortedStations() { return baseline.GetSortedStations(); }

        /// <summary>Stations are only the sampled ones.</summary>
        public double[] GetAdditionalStations() { return new double[0]; }

        public IAeccAssembly AssemblyDbEntity { get { return baseline.Corridor.Assembly; } }
        public AeccBaseBaselines OffsetBaselines { get { return new AeccBaseBaselines(); } }

        public AeccAppliedAssemblies AppliedAssemblies
        {
            get { return new AeccAppliedAssemblies(GetSortedStations().Select(s => new AeccAppliedAssembly(baseline, s))); }
        }
    }

    public sealed partial class AeccAppliedAssembly : IAeccAppliedAssembly
    {
        private readonly AeccBaseline baseline;

        internal AeccAppliedAssembly(AeccBaseline baseline, double station)
        {
            this.baseline = baseline;
            Station = station;
        }

        internal double Station { get; private set; }

        private IEnumerable<AeccAppliedSubassembly> Applied
        {
            get { return baseline.Corridor.Assembly.Subassemblies.Select(s => new AeccAppliedSubassembly(baseline, s, Station)); }
        }

        public AeccAppliedSubassemblies AppliedSubassemblies { get { return new AeccAppliedSubassemblies(Applied); } }
        public IAeccCalculatedPoints GetPoints() { return new AeccCalculatedPoints(Applied.SelectMany(a => a.Points)); }
        public IAeccCalculatedLinks GetLinks() { return new AeccCalculatedLinks(Applied.SelectMany(a => a.Links)); }
        public IAeccCalculatedShapes GetShapes() { return new AeccCalculatedShapes(new IAeccCalculatedShape[0]); }
    }

    public sealed class AeccAppliedSubassembly : IAeccAppliedSubassembly
    {
        private readonly AeccBaseline baseline;
        private readonly AeccSubassembly subassembly;
        private readonly double station;

        internal AeccAppliedSubassembly(AeccBaseline baseline, AeccSubassembly subassembly, double station)
        {
            this.baseline = baseline;
            this.subassembly = subassembly;
            this.station = station;
        }

        internal double Station { get { return station; } }

        internal AeccBaseline Baseline { get { return baseline; } }

        internal IList<IAeccCalculatedPoint> Points
        {
            get { return subassembly.Codes.Select(c => (IAeccCalculatedPoint)new AeccCalculatedPoint(this, c)).ToList(); }
        }

        internal IList<IAeccCalculatedLink> Links
        {
            get
            {
                IList<IAeccCalculatedPoint> points = Points;
                return Enumerable.Range(1, Math.Max(0, points.Count - 1)).Select(i => (IAeccCalculatedLink)new AeccCalculatedLink(points[i - 1], points[i])).ToList();
            }
        }

        public IAeccSubassembly SubassemblyDbEntity { get { return subassembly; } }
        public IAeccBaseBaseline BaselineHookedTo { get { return baseline; } }

        /// <summary>Every subassembly starts on the baseline, at the profile.</summary>
        public object OriginStationOffsetElevationToBaseline { get { return new[] { station, 0.0, 0.0 }; } }

        public IAeccCalculatedPoints CalculatedPoints { get { return new AeccCalculatedPoints(Points); } }
        public IAeccCalculatedLinks CalculatedLinks { get { return new AeccCalculatedLinks(Links); } }
        public IAeccCalculatedShapes CalculatedShapes { get { return new AeccCalculatedShapes(new IAeccCalculatedShape[0]); } }
    }

    public sealed class AeccCalculatedPoint : IAeccCalculatedPoint
    {
        private readonly AeccAppliedSubassembly applied;
        private readonly Baseline.Code code;

        internal AeccCalculatedPoint(AeccAppliedSubassembly applied, Baseline.Code code)
        {
            this.applied = applied;
            this.code = code;
        }

        public AeccItems<string> CorridorCodes { get { return new AeccItems<string>(new[] { code.Name }); } }

        /// <summary>The subassembly's origin lies on the baseline, so both are the same.</summary>
        public object StationOffsetElevationToSubassembly { get { return GetStationOffsetElevationToBaseline(); } }
        public object GetStationOffsetElevationToBaseline() { return new[] { applied.Station, code.Offset, code.Elevation }; }

        public object NormalToSubassembly { get { return GetNormalToBaseline(); } }
        public object GetNormalToBaseline() { return applied.Baseline.Normal(applied.Station); }

        public IAeccAppliedSubassembly SubassemblyBelongedTo { get { return applied; } }
    }

    public sealed class AeccCalculatedLink : IAeccCalculatedLink
    {
        private readonly IAeccCalculatedPoint[] points;

        internal AeccCalculatedLink(params IAeccCalculatedPoint[] points) { this.points = points; }

        /// <summary>Links are drawn as their style says.</summary>
        public bool DrawOverride { get { return false; } }
        public AeccItems<string> CorridorCodes { get { return new AeccItems<string>(new[] { AeccRoadwayLink.TopCode }); } }
        public IAeccCalculatedPoints CalculatedPoints { get { return new AeccCalculatedPoints(points); } }
    }

    /// <summary>The feature lines of a baseline, one set per code.</summary>
    public sealed class AeccBaselineFeatureLines : IAeccBaselineFeatureLines, IAeccFeatureLinesCol
    {
        private readonly AeccBaseline baseline;

        internal AeccBaselineFeatureLines(AeccBaseline baseline) { this.baseline = baseline; }

        private IList<AeccFeatureLines> Sets
        {
            get
            {
                BaselineFeatureLines lines = baseline.Baseline.MainBaselineFeatureLines;
                return lines.FeatureLineCollectionMap.Cast<FeatureLineCollection>().Select(c => new AeccFeatureLines(baseline, c)).ToList();
            }
        }

        public string[] CodeNames { get { return Sets.Select(s => s.FeatureLineCodeInfo.CodeName).ToArray(); } }
        public string HardcodedOffsetBaselineName { get { return ""; } }
        public bool IsMainBaseline { get { return true; } }
        public IAeccFeatureLinesCol FeatureLinesCol { get { return this; } }
        public int Count { get { return Sets.Count; } }
        public IAeccFeatureLines Item(int index) { return Sets[index]; }
    }

    public sealed class AeccFeatureLines : IAeccFeatureLines
    {
        private readonly IList<IAeccFeatureLine> lines;

        internal AeccFeatureLines(AeccBaseline baseline, FeatureLineCollection collection)
        {
            FeatureLineCodeInfo = new AeccFeatureLineCodeInfo(collection.FeatureLineCodeInfo.CodeName);
            lines = collection.Cast<CorridorFeatureLine>().Select(l => (IAeccFeatureLine)new AeccFeatureLine(baseline, FeatureLineCodeInfo.CodeName, l)).ToList();
        }

        public IAeccFeatureLineCodeInfo FeatureLineCodeInfo { get; private set; }
        public int Count { get { return lines.Count; } }
        public IAeccFeatureLine Item(int index) { return lines[index]; }
    }

    public sealed class AeccFeatureLine : IAeccFeatureLine
    {
        private readonly AeccBaseline baseline;
        private readonly CorridorFeatureLine line;

        internal AeccFeatureLine(AeccBaseline baseline, string codeName, CorridorFeatureLine line)
        {
            this.baseline = baseline;
            this.line = line;
            CodeName = codeName;
        }

        public string CodeName { get; private set; }

        /// <summary>One point per sampled station, none a break.</summary>
        public AeccItems<IAeccFeatureLinePoint> FeatureLinePoints
        {
            get
            {
                double[] stations = baseline.GetSortedStations();
                return new AeccItems<IAeccFeatureLinePoint>(line.FeatureLinePoints.Cast<FeatureLinePoint>()
                    .Select((p, i) => (IAeccFeatureLinePoint)new AeccFeatureLinePoint(stations[i], p.XYZ.ToArray())));
            }
        }
    }

    public sealed class AeccFeatureLinePoint : IAeccFeatureLinePoint
    {
        private readonly double[] xyz;

        internal AeccFeatureLinePoint(double station, double[] xyz)
        {
            Station = station;
            this.xyz = xyz;
        }

        public bool IsBreak { get { return false; } }
        public double Station { get; private set; }
        public object XYZ { get { return xyz; } }
    }
}
