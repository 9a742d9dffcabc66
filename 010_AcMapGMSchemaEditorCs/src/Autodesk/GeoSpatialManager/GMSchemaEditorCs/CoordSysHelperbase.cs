/*
 * Classifies coordinate-system text as possible WKT, by a leading OGC keyword, or as a possible
 * SRID, by parsing as a long.
 */
namespace Autodesk.GeoSpatialManager.GMSchemaEditorCs {
	using System;

	public partial class CoordSysHelperbase {
		private static string[] _ogcCS =
			{"COMPD_CS", "FITTED_CS", "GEOCCS", "GEOGCS", "LOCAL_CS",  "PROJCS", "VERT_CS"};

		public static bool IsPossiblyWkt(string wkt) {
			wkt = wkt.Trim();

			for (int i = 0; i < _ogcCS.Length; ++i) {
				// Prefix match is case-sensitive, so "geogcs[...]" is rejected.
				if (wkt.StartsWith(_ogcCS[i]))
					return true;

			}

			return false;
		}

		public static bool IsPossiblySRID(string cs)
		{
			long srid = 0;
			// Negative values and "0" also count as SRIDs.
			return long.TryParse(cs, out srid);
		}

		public static string ConvertSRIDToWkt(string cs)
		{
			return null;
		}
	}
}
