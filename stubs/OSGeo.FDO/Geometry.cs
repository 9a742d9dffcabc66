// Stand-in for the feature data access library's geometry API (OSGeo.FDO.Geometry, OSGeo.FDO.Common):
// points, line strings, polygons and their multi forms, converted to and from FGF bytes and WKT text.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using OSGeo.FDO.Common;

namespace OSGeo.FDO.Common
{
    public enum GeometryType
    {
        GeometryType_None = 0, GeometryType_Point = 1, GeometryType_LineString = 2, GeometryType_Polygon = 3,
        GeometryType_MultiPoint = 4, GeometryType_MultiLineString = 5, GeometryType_MultiPolygon = 6,
        GeometryType_MultiGeometry = 7, GeometryType_CurveString = 10, GeometryType_CurvePolygon = 11,
        GeometryType_MultiCurveString = 12, GeometryType_MultiCurvePolygon = 13
    }

    public enum GeometryComponentType
    {
        GeometryComponentType_LinearRing = 129, GeometryComponentType_CircularArcSegment = 130,
        GeometryComponentType_LineStringSegment = 131, GeometryComponentType_Ring = 132
    }
}

namespace OSGeo.FDO.Geometry
{
    public enum Dimensionality { Dimensionality_XY = 0, Dimensionality_Z = 1, Dimensionality_M = 2 }

    public partial interface IDirectPosition
    {
        double X { get; }
        double Y { get; }
        double Z { get; }
        double M { get; }
        int Dimensionality { get; }
    }

    public partial class DirectPositionImpl : IDirectPosition
    {
        public DirectPositionImpl() { }
        public DirectPositionImpl(double x, double y) { X = x; Y = y; }
        public DirectPositionImpl(double x, double y, double z) { X = x; Y = y; Z = z; Dimensionality = (int)Geometry.Dimensionality.Dimensionality_Z; }
        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }
        public double M { get; set; }
        public int Dimensionality { get; set; }
    }

    public class DirectPositionCollection : List<IDirectPosition> { }

    public interface IEnvelope
    {
        double MinX { get; }
        double MinY { get; }
        double MinZ { get; }
        double MaxX { get; }
        double MaxY { get; }
        double MaxZ { get; }
        bool IsEmpty { get; }
    }

    public class EnvelopeImpl : IEnvelope
    {
        public EnvelopeImpl() { MinX = MinY = MinZ = double.NaN; MaxX = MaxY = MaxZ = double.NaN; }
        public EnvelopeImpl(double minX, double minY, double maxX, double maxY) { MinX = minX; MinY = minY; MaxX = maxX; MaxY = maxY; MinZ = MaxZ = double.NaN; }
        public double MinX { get; set; }
        public double MinY { get; set; }
        public double MinZ { get; set; }
        public double MaxX { get; set; }
        public double MaxY { get; set; }
        public double MaxZ { get; set; }
        public bool IsEmpty { get { return double.IsNaN(MinX); } }

        internal void Add(IDirectPosition p)
        {
            if (IsEmpty) { MinX = MaxX = p.X; MinY = MaxY = p.Y; }
            else { MinX = Math.Min(MinX, p.X); MinY = Math.Min(MinY, p.Y); MaxX = Math.Max(MaxX, p.X); MaxY = Math.Max(MaxY, p.Y); }
        }

        internal bool Intersects(IEnvelope o)
        {
            return !IsEmpty && !o.IsEmpty && MinX <= o.MaxX && o.MinX <= MaxX && MinY <= o.MaxY && o.MinY <= MaxY;
        }
    }

    public interface IGeometry : IDisposable
    {
        IEnvelope Envelope { get; }
        string Text { get; }
        GeometryType DerivedType { get; }
        int Dimensionality { get; }
    }

    public interface IPoint : IGeometry { IDirectPosition Position { get; } }
    public interface ILineString : IGeometry
    {
        int Count { get; }
        IDirectPosition GetItem(int index);
        DirectPositionCollection Positions { get; }
    }
    public interface ILinearRing : IDisposable
    {
        int Count { get; }
        IDirectPosition GetItem(int index);
        DirectPositionCollection Positions { get; }
    }
    public interface IPolygon : IGeometry
    {
        ILinearRing ExteriorRing { get; }
        int InteriorRingCount { get; }
        ILinearRing GetInteriorRing(int index);
    }
    public interface IGeometricAggregateAbstract : IGeometry { int Count { get; } }
    public interface IMultiPoint : IGeometricAggregateAbstract { IPoint GetItem(int index); }
    public interface IMultiLineString : IGeometricAggregateAbstract { ILineString GetItem(int index); }
    public interface IMultiPolygon : IGeometricAggregateAbstract { IPolygon GetItem(int index); }
    public interface IMultiGeometry : IGeometricAggregateAbstract { IGeometry GetItem(int index); }

    /// <summary>The one geometry class of the stand-in: its kind says which interfaces it answers for.</summary>
    internal abstract class GeometryBase : IGeometry
    {
        public abstract GeometryType DerivedType { get; }
        public int Dimensionality { get; set; }
        internal abstract IEnumerable<IDirectPosition> AllPositions();
        public IEnvelope Envelope
        {
            get { var e = new EnvelopeImpl(); foreach (var p in AllPositions()) e.Add(p); return e; }
        }
        public string Text { get { var sb = new StringBuilder(); Wkt.Write(this, sb, true); return sb.ToString(); } }
        /// <summary>
        /// Dispose is empty in this stub, unlike the library's managed geometries, which release
        /// the native geometry object they wrap.
        /// </summary>
        public void Dispose() { }
        public override string ToString() { return Text; }
    }

    internal class LinearRingImpl : ILinearRing
    {
        public LinearRingImpl(IEnumerable<IDirectPosition> pts) { Positions = new DirectPositionCollection(); Positions.AddRange(pts); }
        public int Count { get { return Positions.Count; } }
        public IDirectPosition GetItem(int index) { return Positions[index]; }
        public DirectPositionCollection Positions { get; private set; }
        public void Dispose() { }
    }

    internal class PointImpl : GeometryBase, IPoint
    {
        public IDirectPosition Position { get; set; }
        public override GeometryType DerivedType { get { return GeometryType.GeometryType_Point; } }
        internal override IEnumerable<IDirectPosition> AllPositions() { yield return Position; }
    }

    internal class LineStringImpl : GeometryBase, ILineString
    {
        public DirectPositionCollection Positions { get; set; }
        public int Count { get { return Positions.Count; } }
        public IDirectPosition GetItem(int index) { return Positions[index]; }
        public override GeometryType DerivedType { get { return GeometryType.GeometryType_LineString; } }
        internal override IEnumerable<IDirectPosition> AllPositions() { return Positions; }
    }

    internal class PolygonImpl : GeometryBase, IPolygon
    {
        public List<ILinearRing> Rings = new List<ILinearRing>();
        public ILinearRing ExteriorRing { get { return Rings[0]; } }
        public int InteriorRingCount { get { return Rings.Count - 1; } }
        public ILinearRing GetInteriorRing(int index) { return Rings[index + 1]; }
        public override GeometryType DerivedType { get { return GeometryType.GeometryType_Polygon; } }
        internal override IEnumerable<IDirectPosition> AllPositions() { return Rings.SelectMany(r => r.Positions); }
    }

    internal class AggregateImpl : GeometryBase, IMultiPoint, IMultiLineString, IMultiPolygon, IMultiGeometry
    {
        private readonly GeometryType type;
        public List<IGeometry> Items = new List<IGeometry>();
        public AggregateImpl(GeometryType type) { this.type = type; }
        public override GeometryType DerivedType { get { return type; } }
        public int Count { get { return Items.Count; } }
        IPoint IMultiPoint.GetItem(int index) { return (IPoint)Items[index]; }
        ILineString IMultiLineString.GetItem(int index) { return (ILineString)Items[index]; }
        IPolygon IMultiPolygon.GetItem(int index) { return (IPolygon)Items[index]; }
        IGeometry IMultiGeometry.GetItem(int index) { return Items[index]; }
        internal override IEnumerable<IDirectPosition> AllPositions() { return Items.Cast<GeometryBase>().SelectMany(g => g.AllPositions()); }
    }

    /// <summary>Makes geometries and converts them to and from FGF bytes and FGF/WKT text.</summary>
    public partial class FgfGeometryFactory : IDisposable
    {
        public FgfGeometryFactory() { }

        public IGeometry CreateGeometryFromFgf(byte[] fgf)
        {
            using (var r = new BinaryReader(new MemoryStream(fgf))) return Fgf.Read(r);
        }

        public byte[] GetFgf(IGeometry geometry)
        {
            var ms = new MemoryStream();
            // The cast means this stub can only write geometries it built itself, and it fails for
            // any other IGeometry; the library's factory accepts any IGeometry.
            using (var w = new BinaryWriter(ms)) Fgf.Write((GeometryBase)geometry, w);
            return ms.ToArray();
        }

        public IGeometry CreateGeometry(string fgfText) { return Wkt.Parse(fgfText); }

        public IGeometry CreateGeometry(IEnvelope envelope)
        {
            var p = new PolygonImpl();
            p.Rings.Add(new LinearRingImpl(new IDirectPosition[] {
                new DirectPositionImpl(envelope.MinX, envelope.MinY), new DirectPositionImpl(envelope.MaxX, envelope.MinY),
                new DirectPositionImpl(envelope.MaxX, envelope.MaxY), new DirectPositionImpl(envelope.MinX, envelope.MaxY),
                new DirectPositionImpl(envelope.MinX, envelope.MinY) }));
            return p;
        }

        public IEnvelope CreateEnvelopeXY(double minX, double minY, double maxX, double maxY) { return new EnvelopeImpl(minX, minY, maxX, maxY); }

        public IPoint CreatePoint(IDirectPosition position) { return new PointImpl { Position = position, Dimensionality = position.Dimensionality }; }

        public ILineString CreateLineString(DirectPositionCollection positions)
        {
            var l = new LineStringImpl { Positions = new DirectPositionCollection() };
            l.Positions.AddRange(positions);
            return l;
        }

        public void Dispose() { }
    }

    /// <summary>FGF binary: type, dimensionality, then counts and ordinates, little-endian.</summary>
    internal static class Fgf
    {
        static int Ordinates(int dim) { return 2 + ((dim & 1) != 0 ? 1 : 0) + ((dim & 2) != 0 ? 1 : 0); }

        static IDirectPosition ReadPos(BinaryReader r, int dim)
        {
            var p = new DirectPositionImpl(r.ReadDouble(), r.ReadDouble()) { Dimensionality = dim };
            if ((dim & 1) != 0) p.Z = r.ReadDouble();
            if ((dim & 2) != 0) p.M = r.ReadDouble();
            return p;
        }

        static List<IDirectPosition> ReadPositions(BinaryReader r, int dim)
        {
            int n = r.ReadInt32();
            var list = new List<IDirectPosition>(n);
            for (int i = 0; i < n; i++) list.Add(ReadPos(r, dim));
            return list;
        }

        internal static IGeometry Read(BinaryReader r)
        {
            var type = (GeometryType)r.ReadInt32();
            switch (type)
            {
                case GeometryType.GeometryType_Point:
                    { int dim = r.ReadInt32(); return new PointImpl { Dimensionality = dim, Position = ReadPos(r, dim) }; }
                case GeometryType.GeometryType_LineString:
                    {
                        int dim = r.ReadInt32();
                        var l = new LineStringImpl { Dimensionality = dim, Positions = new DirectPositionCollection() };
                        l.Positions.AddRange(ReadPositions(r, dim));
                        return l;
                    }
                case GeometryType.GeometryType_Polygon:
                    {
                        int dim = r.ReadInt32();
                        var p = new PolygonImpl { Dimensionality = dim };
                        int rings = r.ReadInt32();
                        for (int i = 0; i < rings; i++) p.Rings.Add(new LinearRingImpl(ReadPositions(r, dim)));
                        return p;
                    }
                case GeometryType.GeometryType_MultiPoint:
                case GeometryType.GeometryType_MultiLineString:
                case GeometryType.GeometryType_MultiPolygon:
                case GeometryType.GeometryType_MultiGeometry:
                    {
                        var a = new AggregateImpl(type);
                        int n = r.ReadInt32();
                        for (int i = 0; i < n; i++) a.Items.Add(Read(r));
                        if (n > 0) a.Dimensionality = a.Items[0].Dimensionality;
                        return a;
                    }
                default:
                    // This stub throws for curve types (CurveString, CurvePolygon and their multi
                    // forms), while the library's factory reads them from FGF.
                    throw new System.Exception("FGF geometry type " + (int)type + " is not supported.");
            }
        }

        static void WritePos(BinaryWriter w, IDirectPosition p, int dim)
        {
            w.Write(p.X); w.Write(p.Y);
            if ((dim & 1) != 0) w.Write(p.Z);
            if ((dim & 2) != 0) w.Write(p.M);
        }

        static void WritePositions(BinaryWriter w, IList<IDirectPosition> pts, int dim)
        {
            w.Write(pts.Count);
            foreach (var p in pts) WritePos(w, p, dim);
        }

        internal static void Write(GeometryBase g, BinaryWriter w)
        {
            w.Write((int)g.DerivedType);
            if (g is AggregateImpl a)
            {
                w.Write(a.Items.Count);
                foreach (GeometryBase c in a.Items) Write(c, w);
                return;
            }
            w.Write(g.Dimensionality);
            if (g is PointImpl pt) WritePos(w, pt.Position, g.Dimensionality);
            else if (g is LineStringImpl l) WritePositions(w, l.Positions, g.Dimensionality);
            else if (g is PolygonImpl poly)
            {
                w.Write(poly.Rings.Count);
                foreach (var ring in poly.Rings) WritePositions(w, ring.Positions, g.Dimensionality);
            }
        }
    }

    /// <summary>FGF text (WKT with an optional XYZ/XYM/XYZM dimension word).</summary>
    internal static class Wkt
    {
        static string Num(double d) { return Connections.Store.ValueText(d); }

        static void Pos(IDirectPosition p, int dim, StringBuilder sb)
        {
            sb.Append(Num(p.X)).Append(' ').Append(Num(p.Y));
            if ((dim & 1) != 0) sb.Append(' ').Append(Num(p.Z));
            if ((dim & 2) != 0) sb.Append(' ').Append(Num(p.M));
        }

        static void List(IEnumerable<IDirectPosition> pts, int dim, StringBuilder sb)
        {
            sb.Append('(');
            bool first = true;
            foreach (var p in pts) { if (!first) sb.Append(", "); first = false; Pos(p, dim, sb); }
            sb.Append(')');
        }

        static readonly string[] DimWords = { "", " XYZ", " XYM", " XYZM" };

        internal static void Write(GeometryBase g, StringBuilder sb, bool tagged)
        {
            string name = g.DerivedType.ToString().Substring("GeometryType_".Length).ToUpperInvariant();
            if (name == "MULTIGEOMETRY") name = "GEOMETRYCOLLECTION";
            if (tagged) sb.Append(name).Append(g is AggregateImpl ? "" : DimWords[g.Dimensionality & 3]).Append(' ');
            if (g is PointImpl pt) { sb.Append('('); Pos(pt.Position, g.Dimensionality, sb); sb.Append(')'); }
            else if (g is LineStringImpl l) List(l.Positions, g.Dimensionality, sb);
            else if (g is PolygonImpl poly)
            {
                sb.Append('(');
                for (int i = 0; i < poly.Rings.Count; i++) { if (i > 0) sb.Append(", "); List(poly.Rings[i].Positions, g.Dimensionality, sb); }
                sb.Append(')');
            }
            else if (g is AggregateImpl a)
            {
                sb.Append('(');
                for (int i = 0; i < a.Items.Count; i++)
                {
                    if (i > 0) sb.Append(", ");
                    Write((GeometryBase)a.Items[i], sb, a.DerivedType == GeometryType.GeometryType_MultiGeometry);
                }
                sb.Append(')');
            }
        }

        internal static IGeometry Parse(string text)
        {
            int pos = 0;
            return ParseTagged(text, ref pos);
        }

        static string Word(string s, ref int pos)
        {
            Skip(s, ref pos);
            int start = pos;
            while (pos < s.Length && char.IsLetter(s[pos])) pos++;
            return s.Substring(start, pos - start).ToUpperInvariant();
        }

        static void Skip(string s, ref int pos) { while (pos < s.Length && char.IsWhiteSpace(s[pos])) pos++; }

        static void Expect(string s, ref int pos, char c)
        {
            Skip(s, ref pos);
            if (pos >= s.Length || s[pos] != c) throw new FormatException("Geometry text '" + s + "': '" + c + "' expected at " + pos + ".");
            pos++;
        }

        static bool Next(string s, ref int pos, char c)
        {
            Skip(s, ref pos);
            if (pos < s.Length && s[pos] == c) { pos++; return true; }
            return false;
        }

        static GeometryBase ParseTagged(string s, ref int pos)
        {
            string name = Word(s, ref pos);
            int save = pos;
            string dimWord = Word(s, ref pos);
            int dim = 0;
            if (dimWord == "Z" || dimWord == "XYZ") dim = 1;
            else if (dimWord == "M" || dimWord == "XYM") dim = 2;
            else if (dimWord == "ZM" || dimWord == "XYZM") dim = 3;
            else pos = save;
            return ParseBody(name, dim, s, ref pos);
        }

        static GeometryBase ParseBody(string name, int dim, string s, ref int pos)
        {
            switch (name)
            {
                case "POINT":
                    {
                        Expect(s, ref pos, '(');
                        var p = ParsePos(s, ref pos, ref dim);
                        Expect(s, ref pos, ')');
                        return new PointImpl { Position = p, Dimensionality = dim };
                    }
                case "LINESTRING":
                    {
                        var l = new LineStringImpl { Positions = new DirectPositionCollection() };
                        l.Positions.AddRange(ParseList(s, ref pos, ref dim));
                        l.Dimensionality = dim;
                        return l;
                    }
                case "POLYGON":
                    {
                        var p = new PolygonImpl();
                        Expect(s, ref pos, '(');
                        do p.Rings.Add(new LinearRingImpl(ParseList(s, ref pos, ref dim))); while (Next(s, ref pos, ','));
                        Expect(s, ref pos, ')');
                        p.Dimensionality = dim;
                        return p;
                    }
                case "MULTIPOINT":
                case "MULTILINESTRING":
                case "MULTIPOLYGON":
                case "GEOMETRYCOLLECTION":
                    {
                        var type = name == "MULTIPOINT" ? GeometryType.GeometryType_MultiPoint : name == "MULTILINESTRING" ? GeometryType.GeometryType_MultiLineString
                            : name == "MULTIPOLYGON" ? GeometryType.GeometryType_MultiPolygon : GeometryType.GeometryType_MultiGeometry;
                        string part = name == "MULTIPOINT" ? "POINT" : name == "MULTILINESTRING" ? "LINESTRING" : "POLYGON";
                        var a = new AggregateImpl(type);
                        Expect(s, ref pos, '(');
                        do
                        {
                            GeometryBase item;
                            if (type == GeometryType.GeometryType_MultiGeometry) item = ParseTagged(s, ref pos);
                            else if (type == GeometryType.GeometryType_MultiPoint && !Peek(s, ref pos, '('))
                            {
                                int d = dim;
                                item = new PointImpl { Position = ParsePos(s, ref pos, ref d), Dimensionality = d };
                            }
                            else item = ParseBody(part, dim, s, ref pos);
                            a.Items.Add(item);
                            a.Dimensionality = item.Dimensionality;
                        } while (Next(s, ref pos, ','));
                        Expect(s, ref pos, ')');
                        return a;
                    }
                default:
                    // This stub knows only point, line string and polygon names, their multi forms
                    // and geometry collections, so it rejects the curve geometry text that the
                    // library's factory accepts.
                    throw new FormatException("Geometry text '" + s + "': unknown geometry '" + name + "'.");
            }
        }

        static bool Peek(string s, ref int pos, char c) { Skip(s, ref pos); return pos < s.Length && s[pos] == c; }

        static List<IDirectPosition> ParseList(string s, ref int pos, ref int dim)
        {
            var list = new List<IDirectPosition>();
            Expect(s, ref pos, '(');
            do list.Add(ParsePos(s, ref pos, ref dim)); while (Next(s, ref pos, ','));
            Expect(s, ref pos, ')');
            return list;
        }

        static IDirectPosition ParsePos(string s, ref int pos, ref int dim)
        {
            var nums = new List<double>();
            while (true)
            {
                Skip(s, ref pos);
                int start = pos;
                while (pos < s.Length && (char.IsDigit(s[pos]) || "+-.eE".IndexOf(s[pos]) >= 0)) pos++;
                if (pos == start) break;
                nums.Add(double.Parse(s.Substring(start, pos - start), CultureInfo.InvariantCulture));
            }
            if (nums.Count < 2) throw new FormatException("Geometry text '" + s + "': coordinates expected at " + pos + ".");
            if (dim == 0 && nums.Count == 3) dim = 1;
            if (dim == 0 && nums.Count == 4) dim = 3;
            var p = new DirectPositionImpl(nums[0], nums[1]) { Dimensionality = dim };
            int k = 2;
            if ((dim & 1) != 0 && nums.Count > k) p.Z = nums[k++];
            if ((dim & 2) != 0 && nums.Count > k) p.M = nums[k++];
            return p;
        }
    }
}
