namespace Autodesk.GeoSpatialManager.GMSchemaEditorCs {
	using System;

	/// <summary>
	/// The coordinate-system calls of the schema editor (143) that CoordSysHelperbase.cs does not hold. The
	/// add-on's coordinate-system catalogue is not here: as with the add-on's coordinate-system dialog
	/// stand-in, a code beginning with LL is latitude/longitude on WGS84 and any other a local system
	/// in meters, each named by its code.
	/// </summary>
	public partial class CoordSysHelperbase {
		public static string ConvertCSToWkt(string name) {
			if (string.IsNullOrEmpty(name))
				return null;
			if (IsPossiblyWkt(name))
				return name.Trim();
			if (name.StartsWith("LL", StringComparison.OrdinalIgnoreCase))
				return "GEOGCS[\"" + name + "\",DATUM[\"WGS84\",SPHEROID[\"WGS84\",6378137,298.257223563]],PRIMEM[\"Greenwich\",0],UNIT[\"Degree\",0.0174532925199433]]";
			return "LOCAL_CS[\"" + name + "\",LOCAL_DATUM[\"Local Datum\",0],UNIT[\"Meter\",1.0],AXIS[\"X\",EAST],AXIS[\"Y\",NORTH]]";
		}

		/// <summary>Whether the system has known limits: a latitude/longitude one spans the globe. The
		/// limits are taken by value, as the caller passes them.</summary>
		public static bool GetCoordsysLimits(string name, double minx, double miny, double maxx, double maxy) {
			string wkt = ConvertCSToWkt(name);
			return wkt != null && wkt.StartsWith("GEOGCS");
		}

		/// <summary>The WKT of a coordinate system given as WKT or by code; null when it is neither.</summary>
		public static string CheckForSupportedWktBasedCoordsys(string cs) {
			if (string.IsNullOrEmpty(cs) || cs.Trim().Length == 0)
				return null;
			return ConvertCSToWkt(cs.Trim());
		}
	}
}
