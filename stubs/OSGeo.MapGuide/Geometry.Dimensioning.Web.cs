// Stand-in for the map server platform API's geometry as the web site's dimensioning page (dimensioninginner.aspx)
// uses it: geometry kinds, coordinate collections and iterators, line strings, rings and polygons (over the
// feature data library stand-in's geometry), the curve and multi geometries, and a coordinate system's
// distance measure. Curve rings and polygons are kept as the points of their arcs.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using OSGeo.FDO.Geometry;

namespace OSGeo.MapGuide
{
    public static class MgGeometryType
    {
        public const int Point = 1;
        public const int LineString = 2;
        public const int Polygon = 3;
        public const int MultiPoint = 4;
        public const int MultiLineString = 5;
        public const int MultiPolygon = 6;
        public const int MultiGeometry = 7;
        public const int CurveString = 10;
        public const int CurvePolygon = 11;
        public const int MultiCurveString = 12;
        public const int MultiCurvePolygon = 13;
    }

    public partial class MgGeometry
    {
        public virtual int GetGeometryType()
        {
            return (int)Fdo.DerivedType;
        }

        /// <summary>All the geometry's coordinates, in order.</summary>
        public virtual MgCoordinateIterator GetCoordinates()
        {
            return new MgCoordinateIterator(Positions(Fdo).Select(p => new MgCoordinate(p.X, p.Y, p.Z, p.Dimensionality != 0)));
        }

        internal static IEnumerable<IDirectPosition> Positions(IGeometry geometry)
        {
            if (geometry is IPoint)
                return new[] { ((IPoint)geometry).Position };
            if (geometry is ILineString)
                return ((ILineString)geometry).Positions;
            if (geometry is IPolygon)
            {
                IPolygon polygon = (IPolygon)geometry;
                IEnumerable<IDirectPosition> all = polygon.ExteriorRing.Positions;
                for (int i = 0; i < polygon.InteriorRingCount; i++)
                    all = all.Concat(polygon.GetInteriorRing(i).Positions);
                return all;
            }
            if (geometry is IMultiGeometry)
            {
                IMultiGeometry multi = (IMultiGeometry)geometry;
                return Enumerable.Range(0, multi.Count).SelectMany(i => Positions(multi.GetItem(i)));
            }
            if (geometry is IMultiPoint)
                return Enumerable.Range(0, ((IMultiPoint)geometry).Count).Select(i => ((IMultiPoint)geometry).GetItem(i).Position);
            if (geometry is IMultiLineString)
                return Enumerable.Range(0, ((IMultiLineString)geometry).Count).SelectMany(i => ((IMultiLineString)geometry).GetItem(i).Positions);
            if (geometry is IMultiPolygon)
                return Enumerable.Range(0, ((IMultiPolygon)geometry).Count).SelectMany(i => Positions(((IMultiPolygon)geometry).GetItem(i)));
            return new IDirectPosition[0];
        }

        internal static string Text(IEnumerable<MgCoordinate> coordinates)
        {
            return string.Join(", ", coordinates.Select(c => c.X.ToString("R", CultureInfo.InvariantCulture) + " " + c.Y.ToString("R", CultureInfo.InvariantCulture)));
        }
    }

    public class MgCoordinateIterator : MgGuardDisposable
    {
        private readonly List<MgCoordinate> coordinates;
        private int index = -1;

        internal MgCoordinateIterator(IEnumerable<MgCoordinate> coordinates)
        {
            this.coordinates = coordinates.ToList();
        }

        public bool MoveNext() { return ++index < coordinates.Count; }
        public MgCoordinate GetCurrent() { return coordinates[index]; }
    }

    public class MgLineString : MgGeometry
    {
        internal MgLineString(IGeometry geometry) : base(geometry) { }

        public MgCoordinate GetStartCoordinate() { return Coordinate(0); }
        public MgCoordinate GetEndCoordinate() { return Coordinate(((ILineString)Fdo).Count - 1); }
        public int GetCount() { return ((ILineString)Fdo).Count; }

        private MgCoordinate Coordinate(int index)
        {
            IDirectPosition p = ((ILineString)Fdo).GetItem(index);
            return new MgCoordinate(p.X, p.Y, p.Z, p.Dimensionality != 0);
        }
    }

    public class MgPolygon : MgGeometry
    {
        internal MgPolygon(IGeometry geometry) : base(geometry) { }
    }

    public partial class MgGeometryFactory
    {
        public MgLineString CreateLineString(MgCoordinateCollection coordinates)
        {
            using (var factory = new FgfGeometryFactory())
                return new MgLineString(factory.CreateGeometry("LINESTRING (" + MgGeometry.Text(coordinates) + ")"));
        }

        public MgPolygon CreatePolygon(MgLinearRing outerRing, MgLinearRingCollection innerRings)
        {
            var rings = new List<MgLinearRing> { outerRing };
            if (innerRings != null)
                for (int i = 0; i < innerRings.GetCount(); i++)
                    rings.Add(innerRings.GetItem(i));
            using (var factory = new FgfGeometryFactory())
                return new MgPolygon(factory.CreateGeometry("POLYGON (" + string.Join(", ", rings.Select(r => "(" + MgGeometry.Text(r.Coordinates) + ")")) + ")"));
        }

        /// <summary>The feature data library stand-in holds no curves: a curve ring keeps the points of its
        /// arcs, stroked as a curve string's are, and a curve polygon is the polygon of its ring's points.</summary>
        public MgCurveRing CreateCurveRing(MgCurveSegmentCollection segments)
        {
            return new MgCurveRing(Stroke(segments));
        }

        public MgCurvePolygon CreateCurvePolygon(MgCurveRing outerRing, MgCurveRingCollection innerRings)
        {
            // The inner rings are ignored and only the outer ring's points form the polygon,
            // whereas MapGuide's factory keeps each inner ring as a hole.
            using (var factory = new FgfGeometryFactory())
                return new MgCurvePolygon(factory.CreateGeometry("POLYGON ((" + MgGeometry.Text(outerRing.Coordinates) + "))"));
        }
    }

    public partial class MgCurveSegment
    {
        public MgCoordinate GetStartCoordinate() { return StartCoordinate; }
        public MgCoordinate GetEndCoordinate() { return EndCoordinate; }
    }

    public partial class MgCurveString
    {
        private readonly List<MgCurveSegment> segments = new List<MgCurveSegment>();

        public int GetCount() { return segments.Count; }
        public MgCurveSegment GetSegment(int index) { return segments[index]; }
    }

    public class MgCurveRing : MgGeometryComponent
    {
        internal MgCurveRing(IEnumerable<MgCoordinate> coordinates) { Coordinates = coordinates.ToList(); }
        internal List<MgCoordinate> Coordinates { get; private set; }
        public MgCoordinateIterator GetCoordinates() { return new MgCoordinateIterator(Coordinates); }
    }

    /// <summary>
    /// This collection is empty and can hold no rings, unlike MapGuide's, which adds, counts and
    /// returns curve rings.
    /// </summary>
    public class MgCurveRingCollection : MgGuardDisposable
    {
    }

    public class MgCurvePolygon : MgGeometry
    {
        public MgCurvePolygon(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        internal MgCurvePolygon(IGeometry geometry) : base(geometry) { }
        public MgCurveRing GetExteriorRing() { return new MgCurveRing(((IPolygon)Fdo).ExteriorRing.Positions.Select(p => new MgCoordinate(p.X, p.Y, p.Z, p.Dimensionality != 0))); }
    }

    public class MgMultiCurvePolygon : MgGeometry
    {
        public MgMultiCurvePolygon(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        /// <summary>
        /// The count is always zero here, and GetCurvePolygon throws for any index, whereas
        /// MapGuide returns the number of curve polygons held and the one at each index.
        /// </summary>
        public int GetCount() { return 0; }
        public MgCurvePolygon GetCurvePolygon(int index) { throw new ArgumentOutOfRangeException("index"); }
    }

    public class MgMultiCurveString : MgGeometry
    {
        public MgMultiCurveString(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        /// <summary>
        /// The count is always zero here, and GetCurveString throws for any index, unlike MapGuide,
        /// which returns the curve strings held.
        /// </summary>
        public int GetCount() { return 0; }
        public MgCurveString GetCurveString(int index) { throw new ArgumentOutOfRangeException("index"); }
    }

    public class MgMultiGeometry : MgGeometry
    {
        internal MgMultiGeometry(IGeometry geometry) : base(geometry) { }
        public int GetCount() { return ((IMultiGeometry)Fdo).Count; }
        public MgGeometry GetGeometry(int index) { return Geometries.Wrap(((IMultiGeometry)Fdo).GetItem(index)); }
    }

    public class MgMultiLineString : MgGeometry
    {
        internal MgMultiLineString(IGeometry geometry) : base(geometry) { }
        public int GetCount() { return ((IMultiLineString)Fdo).Count; }
        public MgLineString GetLineString(int index) { return new MgLineString(((IMultiLineString)Fdo).GetItem(index)); }
    }

    public class MgMultiPoint : MgGeometry
    {
        internal MgMultiPoint(IGeometry geometry) : base(geometry) { }
        public int GetCount() { return ((IMultiPoint)Fdo).Count; }
        public MgPoint GetPoint(int index) { return new MgPoint(((IMultiPoint)Fdo).GetItem(index)); }
    }

    public class MgMultiPolygon : MgGeometry
    {
        internal MgMultiPolygon(IGeometry geometry) : base(geometry) { }
        public int GetCount() { return ((IMultiPolygon)Fdo).Count; }
        public MgPolygon GetPolygon(int index) { return new MgPolygon(((IMultiPolygon)Fdo).GetItem(index)); }
    }

    public partial class MgPoint
    {
        public override MgCoordinateIterator GetCoordinates() { return new MgCoordinateIterator(new[] { GetCoordinate() }); }
    }

    /// <summary>Distances between coordinates of a coordinate system, in its units.</summary>
    public partial class MgCoordinateSystemMeasure : MgGuardDisposable
    {
        internal MgCoordinateSystemMeasure(MgCoordinateSystem coordinateSystem)
        {
            CoordinateSystem = coordinateSystem;
        }

        public MgCoordinateSystem CoordinateSystem { get; private set; }

        public double GetDistance(MgCoordinate coord1, MgCoordinate coord2)
        {
            // This is the straight-line distance on X and Y only, with Z and the coordinate system
            // ignored; MapGuide measures a geographic system's distances along its ellipsoid.
            double dx = coord2.X - coord1.X, dy = coord2.Y - coord1.Y;
            return Math.Sqrt(dx * dx + dy * dy);
        }
    }

    public partial class MgCoordinateSystem
    {
        public MgCoordinateSystemMeasure GetMeasure() { return new MgCoordinateSystemMeasure(this); }
    }

}

namespace OSGeo.MapGuide
{

    public partial class MgDataPropertyDefinition
    {
        public void SetDefaultValue(string defaultValue) { DefaultValue = defaultValue; }
    }

    public class MgInvalidResourceNameException : MgException
    {
        public MgInvalidResourceNameException(string message) : base(message) { }
    }
}
