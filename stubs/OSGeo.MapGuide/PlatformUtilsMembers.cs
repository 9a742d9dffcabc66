// Stand-in for the map server platform API: the members the platform utilities (135) call beyond the
// rest of this stand-in: envelope corners, the spatial context's description, extent type and extent,
// and coordinate systems made from WKT (the catalog's where it holds the WKT's name).
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using OSGeo.FDO.Commands.SpatialContext;

namespace OSGeo.MapGuide
{
    public partial class MgEnvelope
    {
        public MgCoordinate LowerLeftCoordinate { get { return LowerLeft; } }
        public MgCoordinate UpperRightCoordinate { get { return UpperRight; } }
    }

    public partial class MgSpatialContextReader
    {
        private readonly List<Tuple<string, int, byte[]>> more = new List<Tuple<string, int, byte[]>>();

        /// <summary>Keeps the description, extent type and extent (FGF) of the context just read.</summary>
        private void Keep(ISpatialContextReader reader)
        {
            more.Add(Tuple.Create(reader.GetDescription(), (int)reader.GetExtentType(), reader.GetExtent()));
        }

        public string Description { get { return more[index].Item1; } }
        public string CoordinateSystem { get { return GetCoordinateSystem(); } }
        public int ExtentType { get { return more[index].Item2; } }

        /// <summary>The extent as AGF bytes, or null when the context has none.</summary>
        public MgByteReader Extent
        {
            get { return more[index].Item3 == null ? null : new MgByteReader(more[index].Item3, MgMimeType.Agf); }
        }
    }

    public partial class MgCoordinateSystemFactory
    {
        /// <summary>A coordinate system from its WKT; text that is not a PROJCS/GEOGCS/LOCAL_CS definition is refused.</summary>
        public MgCoordinateSystem Create(string wkt)
        {
            Match m = Regex.Match(wkt ?? "", @"^\s*(PROJCS|GEOGCS|LOCAL_CS)\s*\[\s*""([^""]*)""");
            if (!m.Success) throw new ArgumentException("'" + wkt + "' is not a coordinate system WKT.");
            // A system the catalog holds by that name is the catalog's (its projection and zone).
            MgCoordinateSystem known = m.Groups[1].Value == "LOCAL_CS" ? null : MgCoordinateSystemDictionary.Find(m.Groups[2].Value);
            if (known != null)
                return known.WithWkt(wkt);
            int projection = m.Groups[1].Value == "GEOGCS" ? MgCoordinateSystemProjectionCode.LL
                : m.Groups[1].Value == "LOCAL_CS" ? MgCoordinateSystemProjectionCode.Nerth : MgCoordinateSystemProjectionCode.Unknown;
            return new MgCoordinateSystem(m.Groups[2].Value, m.Groups[2].Value, projection, 0, false) { Wkt = wkt };
        }
    }

    /// <summary>
    /// The extent of a coordinate system: a geographic system spans the longitudes and latitudes;
    /// others the square of 10,000 km around the origin.
    /// </summary>
    public partial class MgCoordinateSystem
    {
        internal MgCoordinateSystem WithWkt(string wkt) { return new MgCoordinateSystem(CsCode, Description, projectionCode, zone, south) { Wkt = wkt }; }

        private double Half(double geographic) { return GetProjectionCode() == MgCoordinateSystemProjectionCode.LL ? geographic : 1e7; }

        public double MinX { get { return -Half(180); } }
        public double MinY { get { return -Half(90); } }
        public double MaxX { get { return Half(180); } }
        public double MaxY { get { return Half(90); } }
    }
}
