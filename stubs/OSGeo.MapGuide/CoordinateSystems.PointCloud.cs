// Stand-in for the map server platform's coordinate systems (OSGeo.MapGuide), the members the
// point-cloud manager (065) uses: the EPSG codes of the catalog's systems (WGS84 latitude/longitude
// 4326, web Mercator 3857, WGS84 UTM zones 32601-32660 and 32701-32760; the arbitrary X-Y systems
// have none), their WKT, lookup by code, and code-to-code conversion between EPSG codes and the
// catalog's own codes. The resource data type names.
using System;
using System.Globalization;
using System.Linq;

namespace OSGeo.MapGuide
{
    public partial class MgCoordinateSystem
    {
        /// <summary>The EPSG code (0 where there is none).</summary>
        public int EpsgCode
        {
            get
            {
                switch (projectionCode)
                {
                    case MgCoordinateSystemProjectionCode.LL: return 4326;
                    case MgCoordinateSystemProjectionCode.PseudoMercator: return 3857;
                    case MgCoordinateSystemProjectionCode.Utm: return (south ? 32700 : 32600) + zone;
                    default: return 0;
                }
            }
        }

        private const string Geog = "GEOGCS[\"LL84\",DATUM[\"WGS84\",SPHEROID[\"WGS84\",6378137.000,298.25722293]],PRIMEM[\"Greenwich\",0],UNIT[\"Degree\",0.01745329251994]]";

        /// <summary>The system's WKT: the one it was made from, else one written from its definition.</summary>
        internal string ToWkt()
        {
            if (!string.IsNullOrEmpty(Wkt))
                return Wkt;
            switch (projectionCode)
            {
                case MgCoordinateSystemProjectionCode.LL:
                    return Geog;
                case MgCoordinateSystemProjectionCode.Utm:
                    return string.Format(CultureInfo.InvariantCulture,
                        "PROJCS[\"{0}\",{1},PROJECTION[\"Transverse_Mercator\"],PARAMETER[\"false_easting\",500000],PARAMETER[\"false_northing\",{2}],PARAMETER[\"central_meridian\",{3}],PARAMETER[\"scale_factor\",0.9996],PARAMETER[\"latitude_of_origin\",0],UNIT[\"Meter\",1]]",
                        CsCode, Geog, south ? 10000000 : 0, zone * 6 - 183);
                case MgCoordinateSystemProjectionCode.PseudoMercator:
                    return "PROJCS[\"WGS84.PseudoMercator\"," + Geog + ",PROJECTION[\"Popular Visualisation Pseudo Mercator\"],PARAMETER[\"false_easting\",0],PARAMETER[\"false_northing\",0],PARAMETER[\"central_meridian\",0],UNIT[\"Meter\",1]]";
                default:
                    return "LOCAL_CS[\"" + CsCode + "\",LOCAL_DATUM[\"Local Datum\",0],UNIT[\"Meter\",1]]";
            }
        }
    }

    public partial class MgCoordinateSystemDictionary
    {
        public bool Has(string code) { return Find(code) != null; }

        public MgCoordinateSystem GetCoordinateSystem(string code)
        {
            MgCoordinateSystem cs = Find(code);
            if (cs == null)
                throw new MgException("Coordinate system not found: " + code);
            return cs;
        }

        internal static MgCoordinateSystem Find(string code)
        {
            return MgCoordinateSystemCatalog.Systems.FirstOrDefault(s => string.Equals(s.CsCode, code, StringComparison.OrdinalIgnoreCase));
        }
    }

    public partial class MgCoordinateSystemCatalog
    {
        public MgCoordinateSystemFormatConverter GetFormatConverter() { return new MgCoordinateSystemFormatConverter(); }
    }

    public class MgCoordinateSystemFormatConverter : MgGuardDisposable
    {
        internal MgCoordinateSystemFormatConverter() { }

        /// <summary>
        /// A code of one dictionary in another: 1 is EPSG numbers, any other the catalog's own
        /// codes. Empty where the catalog has none.
        /// </summary>
        public string CodeToCode(int sourceFormat, string code, int targetFormat)
        {
            MgCoordinateSystem cs = sourceFormat == 1
                ? MgCoordinateSystemCatalog.Systems.FirstOrDefault(s => s.EpsgCode != 0 && s.EpsgCode.ToString(CultureInfo.InvariantCulture) == code)
                : MgCoordinateSystemDictionary.Find(code);
            if (cs == null)
                return string.Empty;
            return targetFormat == 1 ? cs.EpsgCode.ToString(CultureInfo.InvariantCulture) : cs.CsCode;
        }
    }

    public partial class MgCoordinateSystemFactory
    {
        /// <summary>The WKT of the catalog's system with an EPSG code; empty where it has none.</summary>
        public string ConvertEpsgCodeToWkt(int epsgCode)
        {
            MgCoordinateSystem cs = MgCoordinateSystemCatalog.Systems.FirstOrDefault(s => s.EpsgCode != 0 && s.EpsgCode == epsgCode);
            return cs == null ? string.Empty : cs.ToWkt();
        }

        public string ConvertCoordinateSystemCodeToWkt(string code)
        {
            MgCoordinateSystem cs = MgCoordinateSystemDictionary.Find(code);
            if (cs == null)
                throw new MgException("Coordinate system not found: " + code);
            return cs.ToWkt();
        }
    }

    /// <summary>The kinds of data a resource keeps.</summary>
    public class MgResourceDataType
    {
        public const string Stream = "Stream";
    }
}
