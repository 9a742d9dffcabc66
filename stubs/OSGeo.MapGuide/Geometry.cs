// Stand-in for the map server platform API's geometry: coordinates, envelopes, points and geometries
// read from WKT and written as AGF bytes (the feature data library's FGF), over the feature data
// library stand-in's geometry.
using System;
using OSGeo.FDO.Common;
using OSGeo.FDO.Geometry;

namespace OSGeo.MapGuide
{
    public partial class MgCoordinate : MgSerializable
    {
        /// <summary>
        /// Coordinates and envelopes hold plain doubles, and the envelope constructor sorts its
        /// corners so that LowerLeft keeps the minima; an envelope built from a native pointer has
        /// no corners, which IsNull reports. Each geometry wraps a feature data library geometry
        /// made by a short-lived FgfGeometryFactory from WKT or FGF bytes. Geometries.Wrap picks
        /// the wrapper class by the first interface the geometry matches, falling back to
        /// MgGeometry. WKT output is the geometry's Text, and AGF output is its FGF bytes tagged
        /// with the Agf MIME type.
        /// </summary>
        internal MgCoordinate(double x, double y, double z, bool hasZ) { X = x; Y = y; Z = z; HasZ = hasZ; }
        public double X { get; private set; }
        public double Y { get; private set; }
        public double Z { get; private set; }
        internal bool HasZ { get; private set; }
        public double GetX() { return X; }
        public double GetY() { return Y; }
        public double GetZ() { return Z; }
    }

    public partial class MgEnvelope : MgSerializable
    {
        public MgEnvelope(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }

        public MgEnvelope(double xMin, double yMin, double xMax, double yMax)
        {
            LowerLeft = new MgCoordinate(Math.Min(xMin, xMax), Math.Min(yMin, yMax), 0, false);
            UpperRight = new MgCoordinate(Math.Max(xMin, xMax), Math.Max(yMin, yMax), 0, false);
        }

        public MgCoordinate LowerLeft { get; private set; }
        public MgCoordinate UpperRight { get; private set; }
        public MgCoordinate GetLowerLeftCoordinate() { return LowerLeft; }
        public MgCoordinate GetUpperRightCoordinate() { return UpperRight; }
        public double GetWidth() { return UpperRight.X - LowerLeft.X; }
        public double GetHeight() { return UpperRight.Y - LowerLeft.Y; }
        public bool IsNull() { return LowerLeft == null; }

        public bool Intersects(MgEnvelope other)
        {
            return !IsNull() && !other.IsNull() && LowerLeft.X <= other.UpperRight.X && other.LowerLeft.X <= UpperRight.X
                && LowerLeft.Y <= other.UpperRight.Y && other.LowerLeft.Y <= UpperRight.Y;
        }
    }

    /// <summary>A geometry: its WKT text, envelope and AGF bytes.</summary>
    public partial class MgGeometry : MgSerializable
    {
        internal MgGeometry(IGeometry geometry) { Fdo = geometry; }
        public MgGeometry(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }

        internal IGeometry Fdo { get; private set; }

        public MgEnvelope Envelope()
        {
            IEnvelope e = Fdo.Envelope;
            return new MgEnvelope(e.MinX, e.MinY, e.MaxX, e.MaxY);
        }

        public override string ToString() { return Fdo.Text; }
    }

    public partial class MgPoint : MgGeometry
    {
        internal MgPoint(IGeometry geometry) : base(geometry) { }
        public MgPoint(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }

        public MgCoordinate GetCoordinate()
        {
            IDirectPosition p = ((IPoint)Fdo).Position;
            return new MgCoordinate(p.X, p.Y, p.Z, p.Dimensionality != 0);
        }
    }

    public partial class MgGeometryFactory : MgGuardDisposable
    {
        public MgCoordinate CreateCoordinateXY(double x, double y) { return new MgCoordinate(x, y, 0, false); }
        public MgCoordinate CreateCoordinateXYZ(double x, double y, double z) { return new MgCoordinate(x, y, z, true); }

        public MgPoint CreatePoint(MgCoordinate coordinate)
        {
            using (var factory = new FgfGeometryFactory())
                return new MgPoint(factory.CreatePoint(coordinate.HasZ
                    ? new DirectPositionImpl(coordinate.X, coordinate.Y, coordinate.Z)
                    : new DirectPositionImpl(coordinate.X, coordinate.Y)));
        }
    }

    internal static class Geometries
    {
        internal static MgGeometry Wrap(IGeometry geometry)
        {
            if (geometry is IPoint) return new MgPoint(geometry);
            if (geometry is ILineString) return new MgLineString(geometry);
            if (geometry is IPolygon) return new MgPolygon(geometry);
            if (geometry is IMultiPoint) return new MgMultiPoint(geometry);
            if (geometry is IMultiLineString) return new MgMultiLineString(geometry);
            if (geometry is IMultiPolygon) return new MgMultiPolygon(geometry);
            return geometry is IMultiGeometry ? new MgMultiGeometry(geometry) : new MgGeometry(geometry);
        }
    }

    public class MgWktReaderWriter : MgGuardDisposable
    {
        public MgGeometry Read(string wellKnownText)
        {
            using (var factory = new FgfGeometryFactory())
                return Geometries.Wrap(factory.CreateGeometry(wellKnownText));
        }

        public string Write(MgGeometry geometry) { return geometry.ToString(); }
    }

    /// <summary>AGF, the platform's geometry bytes, is the feature data library's FGF.</summary>
    public class MgAgfReaderWriter : MgGuardDisposable
    {
        public MgGeometry Read(MgByteReader agf)
        {
            using (var factory = new FgfGeometryFactory())
                return Geometries.Wrap(factory.CreateGeometryFromFgf(agf.Bytes));
        }

        public MgByteReader Write(MgGeometry geometry)
        {
            using (var factory = new FgfGeometryFactory())
                return new MgByteReader(factory.GetFgf(geometry.Fdo), MgMimeType.Agf);
        }
    }
}
