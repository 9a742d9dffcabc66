// Stand-in for the civil add-on's corridors (Autodesk.Civil.DatabaseServices.Corridor, Baseline,
// feature lines by code): a baseline follows an alignment and its profile; each code of its
// assembly is a point at a fixed offset and height from the profile, and its feature line joins
// that point at every sampled station.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Civil.Land.DatabaseServices;
using CivilHost;

namespace Autodesk.Civil.DatabaseServices
{
    public sealed class FeatureLineCodeInfo
    {
        internal FeatureLineCodeInfo(string codeName) { CodeName = codeName; }

        public string CodeName { get; private set; }
    }

    public sealed class FeatureLineCodeInfoCollection : IEnumerable
    {
        private readonly List<FeatureLineCodeInfo> items;

        internal FeatureLineCodeInfoCollection(IEnumerable<string> codes) { items = codes.Select(c => new FeatureLineCodeInfo(c)).ToList(); }

        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }

    /// <summary>A point of a corridor feature line.</summary>
    public sealed class FeatureLinePoint
    {
        internal FeatureLinePoint(Point3d xyz) { XYZ = xyz; }

        public Point3d XYZ { get; private set; }
    }

    public sealed class FeatureLinePointCollection : IEnumerable
    {
        private readonly List<FeatureLinePoint> points;

        internal FeatureLinePointCollection(List<FeatureLinePoint> points) { this.points = points; }

        public IEnumerator GetEnumerator() { return points.GetEnumerator(); }
    }

    /// <summary>The feature line of one code along one baseline.</summary>
    public sealed class CorridorFeatureLine
    {
        private readonly Baseline baseline;
        private readonly Baseline.Code code;

        internal CorridorFeatureLine(Baseline baseline, Baseline.Code code)
        {
            this.baseline = baseline;
            this.code = code;
        }

        public ObjectId StyleId { get { return code.StyleId; } }

        public FeatureLinePointCollection FeatureLinePoints
        {
            get
            {
                Alignment alignment = Objects.Get<Alignment>(baseline.AlignmentId);
                Profile profile = Objects.Get<Profile>(baseline.ProfileId);
                List<FeatureLinePoint> points = new List<FeatureLinePoint>();
                foreach (double station in baseline.Stations())
                {
                    double x = 0, y = 0;
                    alignment.PointLocation(station, code.Offset, ref x, ref y);
                    points.Add(new FeatureLinePoint(new Point3d(x, y, profile.ElevationAt(station) + code.Elevation)));
                }
                return new FeatureLinePointCollection(points);
            }
        }

        /// <summary>Draws the feature line as a 3D polyline on the current layer of the drawing.</summary>
        public ObjectIdCollection ExportAsPolyline3dCollection()
        {
            Point3dCollection points = new Point3dCollection();
            foreach (FeatureLinePoint point in FeatureLinePoints)
                points.Add(point.XYZ);
            Polyline3d polyline = new Polyline3d(Poly3dType.SimplePoly, points, false);
            polyline.SetDatabaseDefaults(baseline.Database);
            return new ObjectIdCollection(new[] { Objects.AddToModelSpace(baseline.Database, polyline) });
        }
    }

    /// <summary>The feature lines of one code.</summary>
    public sealed class FeatureLineCollection : IEnumerable
    {
        private readonly List<CorridorFeatureLine> lines;

        internal FeatureLineCollection(string code, List<CorridorFeatureLine> lines)
        {
            FeatureLineCodeInfo = new FeatureLineCodeInfo(code);
            this.lines = lines;
        }

        public FeatureLineCodeInfo FeatureLineCodeInfo { get; private set; }

        public IEnumerator GetEnumerator() { return lines.GetEnumerator(); }
    }

    /// <summary>The feature lines of a baseline, one collection per code.</summary>
    public sealed class FeatureLineCollectionMap : IEnumerable
    {
        private readonly List<FeatureLineCollection> collections;

        internal FeatureLineCollectionMap(List<FeatureLineCollection> collections) { this.collections = collections; }

        public IEnumerator GetEnumerator() { return collections.GetEnumerator(); }
    }

    public sealed class BaselineFeatureLines
    {
        internal BaselineFeatureLines(FeatureLineCollectionMap map) { FeatureLineCollectionMap = map; }

        public FeatureLineCollectionMap FeatureLineCollectionMap { get; private set; }
    }

    [Serializable]
    public sealed partial class Baseline
    {
        [Serializable]
        internal sealed class Code
        {
            public string Name;
            public double Offset, Elevation;
            public ObjectId StyleId;
        }

        private readonly List<Code> codes = new List<Code>();

        internal Baseline(ObjectId alignmentId, ObjectId profileId, double frequency)
        {
            AlignmentId = alignmentId;
            ProfileId = profileId;
            Frequency = frequency;
        }

        internal Database Database { get { return AlignmentId.Database; } }

        internal IList<Code> Codes { get { return codes; } }

        /// <summary>
        /// A single Frequency holds for the whole baseline here, while the add-on sets sampling
        /// frequencies for each region of a baseline.
        /// </summary>
        internal double Frequency { get; private set; }

        public ObjectId AlignmentId { get; private set; }

        public ObjectId ProfileId { get; private set; }

        /// <summary>Where the alignment and its profile overlap.</summary>
        public double StartStation { get { return Math.Max(Objects.Get<Alignment>(AlignmentId).StartingStation, Objects.Get<Profile>(ProfileId).StartingStation); } }

        public double EndStation { get { return Math.Min(Objects.Get<Alignment>(AlignmentId).EndingStation, Objects.Get<Profile>(ProfileId).EndingStation); } }

        /// <summary>The sampled stations: every Frequency from the start, and the end.</summary>
        internal IEnumerable<double> Stations()
        {
            double start = StartStation, end = EndStation;
            // Stations here are only equal steps from the start plus the end: for example, start
            // 0, end 25 and Frequency 10 give 0, 10, 20 and 25. The add-on's corridors can also
            // sample at alignment and profile geometry points, so they can give more stations.
            for (double station = start; station < end - 1e-8; station += Frequency)
                yield return station;
            yield return end;
        }

        public BaselineFeatureLines MainBaselineFeatureLines
        {
            get
            {
                return new BaselineFeatureLines(new FeatureLineCollectionMap(codes.Select(c => c.Name).Distinct()
                    .Select(name => new FeatureLineCollection(name, codes.Where(c => c.Name == name).Select(c => new CorridorFeatureLine(this, c)).ToList()))
                    .ToList()));
            }
        }
    }

    public sealed class BaselineCollection : IEnumerable
    {
        private readonly List<Baseline> baselines;

        internal BaselineCollection(List<Baseline> baselines) { this.baselines = baselines; }

        public IEnumerator GetEnumerator() { return baselines.GetEnumerator(); }
    }

    [Serializable]
    public sealed class Corridor : Entity
    {
        internal const string DxfName = "AECC_CORRIDOR";

        private readonly List<Baseline> baselines = new List<Baseline>();

        internal List<Baseline> BaselineList { get { return baselines; } }

        public BaselineCollection Baselines { get { return new BaselineCollection(baselines); } }

        /// <summary>The codes of all its baselines' feature lines, each once.</summary>
        public FeatureLineCodeInfoCollection FeatureLineCodeInfos
        {
            get { return new FeatureLineCodeInfoCollection(baselines.SelectMany(b => b.Codes).Select(c => c.Name).Distinct()); }
        }
    }

    /// <summary>The corridors of a drawing: their ids in the order they were made.</summary>
    public sealed class CorridorCollection : IEnumerable
    {
        private readonly Database database;

        internal CorridorCollection(Database database) { this.database = database; }

        public IEnumerator GetEnumerator() { return Objects.Ids<Corridor>(database).GetEnumerator(); }
    }
}
