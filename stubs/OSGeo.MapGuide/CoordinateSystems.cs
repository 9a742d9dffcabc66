// Stand-in for the map server platform's coordinate systems (OSGeo.MapGuide MgCoordinateSystem*): a
// small catalog (WGS84 latitude/longitude, the 120 WGS84 UTM zones, the spherical web Mercator, the
// arbitrary X-Y systems, one per linear unit) with its categories, conversions to and from longitude/latitude, transforms
// between systems, and MGRS grid references. Datum shifts are not applied: every earth system here is
// on WGS84.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace OSGeo.MapGuide
{
    /// <summary>
    /// A fixed, in-memory catalog that is built once into static lists and shared by every factory,
    /// catalog, dictionary and enumerator the stub hands out. Each conversion between systems goes
    /// through longitude/latitude on WGS84: UTM uses the series of TransverseMercator, web Mercator
    /// uses a sphere of the equatorial radius, and the arbitrary X-Y systems have no earth
    /// conversion at all. A transform between two systems with the same code returns the point
    /// unchanged, and the factory refuses to pair an earth system with an X-Y one. MGRS references
    /// are computed from the same UTM formulas, and the enumerator hands out its items in batches
    /// until Reset starts it again from the first.
    /// </summary>
    public class MgCoordinateSystemProjectionCode
    {
        public const int Unknown = 0;
        public const int LL = 1;
        public const int Utm = 2;
        public const int PseudoMercator = 3;
        public const int Nerth = 4;
    }

    public class MgCoordinateSystemEllipsoid : MgGuardDisposable
    {
        internal MgCoordinateSystemEllipsoid(string code, double equatorialRadius, double polarRadius)
        {
            Code = code;
            equatorial = equatorialRadius;
            polar = polarRadius;
        }

        private readonly double equatorial;
        private readonly double polar;

        public string Code { get; private set; }
        public double GetEquatorialRadius() { return equatorial; }
        public double GetPolarRadius() { return polar; }

        internal double Eccentricity2 { get { return 1 - polar * polar / (equatorial * equatorial); } }

        internal static readonly MgCoordinateSystemEllipsoid Wgs84 = new MgCoordinateSystemEllipsoid("WGS84", 6378137.0, 6356752.314245);
    }

    /// <summary>One coordinate system of the catalog.</summary>
    public partial class MgCoordinateSystem : MgGuardDisposable
    {
        private readonly int zone;
        private readonly bool south;

        internal MgCoordinateSystem(string code, string description, int projectionCode, int zone, bool south)
        {
            CsCode = code;
            Description = description;
            this.projectionCode = projectionCode;
            this.zone = zone;
            this.south = south;
        }

        private readonly int projectionCode;

        public string CsCode { get; private set; }
        public string Description { get; private set; }
        public string GetCsCode() { return CsCode; }
        public string GetDescription() { return Description; }
        public int GetProjectionCode() { return projectionCode; }

        public string GetEllipsoid() { return projectionCode == MgCoordinateSystemProjectionCode.Nerth ? "" : MgCoordinateSystemEllipsoid.Wgs84.Code; }

        public MgCoordinateSystemEllipsoid GetEllipsoidDefinition()
        {
            if (projectionCode == MgCoordinateSystemProjectionCode.Nerth)
                throw new MgException("An arbitrary X-Y system has no ellipsoid: " + CsCode);
            return MgCoordinateSystemEllipsoid.Wgs84;
        }

        public MgCoordinate ConvertToLonLat(double x, double y)
        {
            double lon, lat;
            switch (projectionCode)
            {
                case MgCoordinateSystemProjectionCode.LL:
                    return new MgCoordinate(x, y, 0, false);
                case MgCoordinateSystemProjectionCode.Utm:
                    TransverseMercator.Inverse(x, y, zone, south, out lon, out lat);
                    return new MgCoordinate(lon, lat, 0, false);
                case MgCoordinateSystemProjectionCode.PseudoMercator:
                    double r = MgCoordinateSystemEllipsoid.Wgs84.GetEquatorialRadius();
                    return new MgCoordinate(x / r * 180 / Math.PI, (2 * Math.Atan(Math.Exp(y / r)) - Math.PI / 2) * 180 / Math.PI, 0, false);
                default:
                    throw new MgException("Not an earth system: " + CsCode);
            }
        }

        public MgCoordinate ConvertFromLonLat(MgCoordinate lonLat) { return ConvertFromLonLat(lonLat.X, lonLat.Y); }

        public MgCoordinate ConvertFromLonLat(double lon, double lat)
        {
            double x, y;
            switch (projectionCode)
            {
                case MgCoordinateSystemProjectionCode.LL:
                    return new MgCoordinate(lon, lat, 0, false);
                case MgCoordinateSystemProjectionCode.Utm:
                    TransverseMercator.Forward(lon, lat, zone, south, out x, out y);
                    return new MgCoordinate(x, y, 0, false);
                case MgCoordinateSystemProjectionCode.PseudoMercator:
                    double r = MgCoordinateSystemEllipsoid.Wgs84.GetEquatorialRadius();
                    return new MgCoordinate(r * lon * Math.PI / 180, r * Math.Log(Math.Tan(Math.PI / 4 + lat * Math.PI / 360)), 0, false);
                default:
                    throw new MgException("Not an earth system: " + CsCode);
            }
        }

        internal bool IsEarth { get { return projectionCode != MgCoordinateSystemProjectionCode.Nerth; } }
    }

    /// <summary>Transverse Mercator on WGS84 with the UTM zone parameters (series to the sixth order).</summary>
    internal static class TransverseMercator
    {
        private const double K0 = 0.9996;

        private static double CentralMeridian(int zone) { return (zone - 1) * 6 - 180 + 3; }

        internal static void Forward(double lon, double lat, int zone, bool south, out double x, out double y)
        {
            var ell = MgCoordinateSystemEllipsoid.Wgs84;
            double a = ell.GetEquatorialRadius(), e2 = ell.Eccentricity2, ep2 = e2 / (1 - e2);
            double phi = lat * Math.PI / 180, dl = (lon - CentralMeridian(zone)) * Math.PI / 180;
            double n = a / Math.Sqrt(1 - e2 * Math.Sin(phi) * Math.Sin(phi));
            double t = Math.Tan(phi) * Math.Tan(phi), c = ep2 * Math.Cos(phi) * Math.Cos(phi), A = Math.Cos(phi) * dl;
            double m = MeridianArc(phi, a, e2);
            x = K0 * n * (A + (1 - t + c) * Math.Pow(A, 3) / 6 + (5 - 18 * t + t * t + 72 * c - 58 * ep2) * Math.Pow(A, 5) / 120) + 500000.0;
            y = K0 * (m + n * Math.Tan(phi) * (A * A / 2 + (5 - t + 9 * c + 4 * c * c) * Math.Pow(A, 4) / 24 + (61 - 58 * t + t * t + 600 * c - 330 * ep2) * Math.Pow(A, 6) / 720));
            if (south)
                y += 10000000.0;
        }

        internal static void Inverse(double x, double y, int zone, bool south, out double lon, out double lat)
        {
            var ell = MgCoordinateSystemEllipsoid.Wgs84;
            double a = ell.GetEquatorialRadius(), e2 = ell.Eccentricity2, ep2 = e2 / (1 - e2);
            double m = (south ? y - 10000000.0 : y) / K0;
            double mu = m / (a * (1 - e2 / 4 - 3 * e2 * e2 / 64 - 5 * e2 * e2 * e2 / 256));
            double e1 = (1 - Math.Sqrt(1 - e2)) / (1 + Math.Sqrt(1 - e2));
            double phi1 = mu + (3 * e1 / 2 - 27 * Math.Pow(e1, 3) / 32) * Math.Sin(2 * mu) + (21 * e1 * e1 / 16 - 55 * Math.Pow(e1, 4) / 32) * Math.Sin(4 * mu)
                + (151 * Math.Pow(e1, 3) / 96) * Math.Sin(6 * mu) + (1097 * Math.Pow(e1, 4) / 512) * Math.Sin(8 * mu);
            double n1 = a / Math.Sqrt(1 - e2 * Math.Sin(phi1) * Math.Sin(phi1));
            double t1 = Math.Tan(phi1) * Math.Tan(phi1), c1 = ep2 * Math.Cos(phi1) * Math.Cos(phi1);
            double r1 = a * (1 - e2) / Math.Pow(1 - e2 * Math.Sin(phi1) * Math.Sin(phi1), 1.5);
            double d = (x - 500000.0) / (n1 * K0);
            double phi = phi1 - (n1 * Math.Tan(phi1) / r1) * (d * d / 2 - (5 + 3 * t1 + 10 * c1 - 4 * c1 * c1 - 9 * ep2) * Math.Pow(d, 4) / 24
                + (61 + 90 * t1 + 298 * c1 + 45 * t1 * t1 - 252 * ep2 - 3 * c1 * c1) * Math.Pow(d, 6) / 720);
            double dl = (d - (1 + 2 * t1 + c1) * Math.Pow(d, 3) / 6 + (5 - 2 * c1 + 28 * t1 - 3 * c1 * c1 + 8 * ep2 + 24 * t1 * t1) * Math.Pow(d, 5) / 120) / Math.Cos(phi1);
            lat = phi * 180 / Math.PI;
            lon = CentralMeridian(zone) + dl * 180 / Math.PI;
        }

        private static double MeridianArc(double phi, double a, double e2)
        {
            return a * ((1 - e2 / 4 - 3 * e2 * e2 / 64 - 5 * e2 * e2 * e2 / 256) * phi - (3 * e2 / 8 + 3 * e2 * e2 / 32 + 45 * e2 * e2 * e2 / 1024) * Math.Sin(2 * phi)
                + (15 * e2 * e2 / 256 + 45 * e2 * e2 * e2 / 1024) * Math.Sin(4 * phi) - (35 * e2 * e2 * e2 / 3072) * Math.Sin(6 * phi));
        }
    }

    public partial class MgCoordinateSystemTransform : MgGuardDisposable
    {
        private readonly MgCoordinateSystem source;
        private readonly MgCoordinateSystem target;

        internal MgCoordinateSystemTransform(MgCoordinateSystem source, MgCoordinateSystem target)
        {
            this.source = source;
            this.target = target;
        }

        public MgCoordinate Transform(double x, double y)
        {
            if (source.CsCode == target.CsCode)
                return new MgCoordinate(x, y, 0, false);
            MgCoordinate lonLat = source.ConvertToLonLat(x, y);
            return target.ConvertFromLonLat(lonLat.X, lonLat.Y);
        }
    }

    /// <summary>
    /// MGRS grid references: UTM zone and latitude band, the 100 km square's letters (lettering AA, or
    /// AL with the rows moved by ten letters) and the easting and northing within it.
    /// </summary>
    public class MgCoordinateSystemMgrs : MgGuardDisposable
    {
        private const string Bands = "CDEFGHJKLMNPQRSTUVWX";
        private const string Rows = "ABCDEFGHJKLMNPQRSTUV";
        private static readonly string[] Columns = { "STUVWXYZ", "ABCDEFGH", "JKLMNPQR" };
        private readonly short letteringScheme;

        internal MgCoordinateSystemMgrs(short letteringScheme) { this.letteringScheme = letteringScheme; }

        private int RowOffset(int zone) { return (zone % 2 == 0 ? 5 : 0) + (letteringScheme == 1 ? 10 : 0); }

        /// <summary>precision: digits of easting and northing (0 to 5); below 0 only zone and band.</summary>
        public string ConvertFromLonLat(double lon, double lat, int precision)
        {
            // The MGRS standard covers the polar caps beyond these latitudes with UPS references;
            // this stub throws there instead of giving them.
            if (lat < -80 || lat > 84)
                throw new MgException("Outside the MGRS UTM area: " + lat.ToString(CultureInfo.InvariantCulture));
            // In this stub the zone comes from longitude alone; the MGRS standard's special zones
            // around Norway and Svalbard are not applied.
            int zone = Math.Min(60, (int)Math.Floor((lon + 180) / 6) + 1);
            char band = Bands[Math.Min(19, (int)Math.Floor((lat + 80) / 8))];
            string head = zone.ToString("00", CultureInfo.InvariantCulture) + band;
            if (precision < 0)
                return head;
            double x, y;
            TransverseMercator.Forward(lon, lat, zone, lat < 0, out x, out y);
            int column = (int)Math.Floor(x / 100000);
            int row = (int)Math.Floor(y / 100000);
            string square = "" + Columns[zone % 3][column - 1] + Rows[(row + RowOffset(zone)) % 20];
            int divisor = (int)Math.Pow(10, 5 - precision);
            long e = (long)Math.Floor(x - column * 100000.0) / divisor;
            long n = (long)Math.Floor(y - row * 100000.0) / divisor;
            string format = new string('0', precision);
            return head + square + (precision > 0 ? e.ToString(format, CultureInfo.InvariantCulture) + n.ToString(format, CultureInfo.InvariantCulture) : "");
        }

        /// <summary>
        /// position: where in the referenced cell the point goes: 1 centre, 2 south-west, 3 west,
        /// 4 north-west, 5 north, 6 north-east, 7 east, 8 south-east, 9 south (others: south-west).
        /// </summary>
        public MgCoordinate ConvertToLonLat(string mgrs, int position)
        {
            string text = mgrs.Replace(" ", "").ToUpperInvariant();
            int i = 0;
            while (i < text.Length && char.IsDigit(text[i]))
                i++;
            if (i == 0 || text.Length < i + 3)
                throw new MgException("Not an MGRS reference: " + mgrs);
            int zone = int.Parse(text.Substring(0, i), CultureInfo.InvariantCulture);
            int bandIndex = Bands.IndexOf(text[i]);
            int column = Columns[zone % 3].IndexOf(text[i + 1]) + 1;
            int rowLetter = Rows.IndexOf(text[i + 2]);
            string digits = text.Substring(i + 3);
            if (zone < 1 || zone > 60 || bandIndex < 0 || column < 1 || rowLetter < 0 || digits.Length % 2 != 0 || digits.Length > 10 || !digits.All(char.IsDigit))
                throw new MgException("Not an MGRS reference: " + mgrs);
            int precision = digits.Length / 2;
            double cell = Math.Pow(10, 5 - precision);
            double easting = column * 100000.0 + (precision > 0 ? double.Parse(digits.Substring(0, precision), CultureInfo.InvariantCulture) * cell : 0);
            double northing = ((rowLetter - RowOffset(zone)) % 20 + 20) % 20 * 100000.0 + (precision > 0 ? double.Parse(digits.Substring(precision), CultureInfo.InvariantCulture) * cell : 0);
            double[] east = { 0, 0.5, 0, 0, 0, 0.5, 1, 1, 1, 0.5 };
            double[] north = { 0, 0.5, 0, 0.5, 1, 1, 1, 0.5, 0, 0 };
            if (position >= 1 && position <= 9)
            {
                easting += east[position] * cell;
                northing += north[position] * cell;
            }
            bool south = bandIndex < 10;
            double bandSouth = -80 + bandIndex * 8;
            double unused, minNorthing;
            TransverseMercator.Forward((zone - 1) * 6 - 180 + 3, bandSouth, zone, south, out unused, out minNorthing);
            while (northing < minNorthing - 100000)
                northing += 2000000;
            double lon, lat;
            TransverseMercator.Inverse(easting, northing, zone, south, out lon, out lat);
            return new MgCoordinate(lon, lat, 0, false);
        }
    }

    public class MgDisposableCollection : MgListCollection<MgDisposable>
    {
    }

    public class MgCoordinateSystemEnum : MgGuardDisposable
    {
        private readonly IList<MgDisposable> items;
        private int next;

        internal MgCoordinateSystemEnum(IList<MgDisposable> items) { this.items = items; }

        /// <summary>The next count items (fewer at the end).</summary>
        public MgDisposableCollection Next(int count)
        {
            var batch = new MgDisposableCollection();
            for (; count > 0 && next < items.Count; count--)
                batch.Add(items[next++]);
            return batch;
        }

        public void Reset() { next = 0; }
    }

    public class MgCoordinateSystemCategory : MgGuardDisposable
    {
        private readonly string name;
        private readonly MgStringCollection systems = new MgStringCollection();

        internal MgCoordinateSystemCategory(string name, IEnumerable<string> codes)
        {
            this.name = name;
            foreach (string code in codes)
                systems.Add(code);
        }

        public string GetName() { return name; }
        public MgStringCollection GetCoordinateSystems() { return systems; }
    }

    public partial class MgCoordinateSystemDictionary : MgGuardDisposable
    {
        internal MgCoordinateSystemDictionary() { }

        public int GetSize() { return MgCoordinateSystemCatalog.Systems.Count; }
        public MgCoordinateSystemEnum GetEnum() { return new MgCoordinateSystemEnum(MgCoordinateSystemCatalog.Systems.Cast<MgDisposable>().ToList()); }
    }

    public class MgCoordinateSystemCategoryDictionary : MgGuardDisposable
    {
        internal MgCoordinateSystemCategoryDictionary() { }

        public int GetSize() { return MgCoordinateSystemCatalog.Categories.Count; }
        public MgCoordinateSystemEnum GetEnum() { return new MgCoordinateSystemEnum(MgCoordinateSystemCatalog.Categories.Cast<MgDisposable>().ToList()); }
    }

    public partial class MgCoordinateSystemCatalog : MgGuardDisposable
    {
        internal static readonly List<MgCoordinateSystem> Systems = MakeSystems();
        internal static readonly List<MgCoordinateSystemCategory> Categories = new List<MgCoordinateSystemCategory>
        {
            new MgCoordinateSystemCategory("Lat Longs", new[] { "LL84" }),
            new MgCoordinateSystemCategory("UTM, WGS84 Datum", Systems.Where(s => s.GetProjectionCode() == MgCoordinateSystemProjectionCode.Utm).Select(s => s.CsCode)),
            new MgCoordinateSystemCategory("World/Continental", new[] { "WGS84.PseudoMercator" }),
            new MgCoordinateSystemCategory("Arbitrary X-Y Coordinate Systems", Systems.Where(s => !s.IsEarth).Select(s => s.CsCode)),
        };

        private static List<MgCoordinateSystem> MakeSystems()
        {
            var systems = new List<MgCoordinateSystem>
            {
                new MgCoordinateSystem("LL84", "WGS84 datum, Latitude-Longitude; Degrees", MgCoordinateSystemProjectionCode.LL, 0, false),
                new MgCoordinateSystem("WGS84.PseudoMercator", "WGS84 Popular Visualisation Pseudo Mercator", MgCoordinateSystemProjectionCode.PseudoMercator, 0, false),
            };
            // The arbitrary X-Y systems, one per linear unit: code, unit name, metres per unit.
            foreach (var unit in new[] { Tuple.Create("M", "Meter", 1.0), Tuple.Create("FT", "US Survey Foot", 1200.0 / 3937), Tuple.Create("IFT", "Foot", 0.3048),
                Tuple.Create("IN", "Inch", 0.0254), Tuple.Create("YD", "Yard", 0.9144), Tuple.Create("MI", "Mile", 1609.344),
                Tuple.Create("MM", "Millimeter", 0.001), Tuple.Create("CM", "Centimeter", 0.01), Tuple.Create("KM", "Kilometer", 1000.0) })
                systems.Add(new MgCoordinateSystem("XY-" + unit.Item1, "Arbitrary X-Y Coordinates (" + unit.Item2 + ")", MgCoordinateSystemProjectionCode.Nerth, 0, false)
                {
                    Wkt = string.Format(CultureInfo.InvariantCulture, "LOCAL_CS[\"XY-{0}\",LOCAL_DATUM[\"Local Datum\",0],UNIT[\"{1}\",{2:R}]]", unit.Item1, unit.Item2, unit.Item3)
                });
            foreach (bool south in new[] { false, true })
                for (int zone = 1; zone <= 60; zone++)
                    systems.Add(new MgCoordinateSystem("UTM84-" + zone + (south ? "S" : "N"), "UTM with WGS84, zone " + zone + ", " + (south ? "South" : "North") + ", Meter", MgCoordinateSystemProjectionCode.Utm, zone, south));
            return systems;
        }

        internal MgCoordinateSystemCatalog() { }

        public MgCoordinateSystemDictionary GetCoordinateSystemDictionary() { return new MgCoordinateSystemDictionary(); }
        public MgCoordinateSystemCategoryDictionary GetCategoryDictionary() { return new MgCoordinateSystemCategoryDictionary(); }
    }

    public partial class MgCoordinateSystemFactory : MgGuardDisposable
    {
        public MgCoordinateSystemCatalog GetCatalog() { return new MgCoordinateSystemCatalog(); }

        public MgCoordinateSystem CreateFromCode(string code)
        {
            MgCoordinateSystem cs = MgCoordinateSystemCatalog.Systems.FirstOrDefault(s => string.Equals(s.CsCode, code, StringComparison.OrdinalIgnoreCase));
            if (cs == null)
                throw new MgException("Coordinate system not found: " + code);
            return cs;
        }

        public MgCoordinateSystemTransform GetTransform(MgCoordinateSystem source, MgCoordinateSystem target)
        {
            if (source.IsEarth != target.IsEarth && source.CsCode != target.CsCode)
                throw new MgException("No transform between " + source.CsCode + " and " + target.CsCode);
            return new MgCoordinateSystemTransform(source, target);
        }

        /// <summary>MGRS on an ellipsoid (only WGS84 here); letteringScheme 0 is AA, 1 is AL.</summary>
        public MgCoordinateSystemMgrs GetMgrsEllipsoid(string ellipsoidCode, short letteringScheme, bool solveForUtm)
        {
            // Only the WGS84 ellipsoid is found in this stub; the real catalog's other ellipsoids
            // throw here.
            if (ellipsoidCode != MgCoordinateSystemEllipsoid.Wgs84.Code)
                throw new MgException("Ellipsoid not found: " + ellipsoidCode);
            return new MgCoordinateSystemMgrs(letteringScheme);
        }
    }
}
