/*
 * Wraps the static coordinate-system routines of CoordSysHelperbase for the schema editor, so most
 * methods just pass their argument through. The support check adds a localized message box when
 * the coordinate system is rejected.
 */
using System.Windows.Forms;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    class CoordSysHelper
    {
        public static bool GetCoordsysLimits(string name, out double minx, out double miny, out double maxx, out double maxy)
        {
            // C# requires every out parameter to be assigned before the method returns, so all
            // four limits start at 0.0.
            minx = miny = maxx = maxy = 0.0;
            return Autodesk.GeoSpatialManager.GMSchemaEditorCs.CoordSysHelperbase.GetCoordsysLimits(name, minx, miny, maxx, maxy);
        }

        public static string ConvertCSToWkt(string name)
        {
            return Autodesk.GeoSpatialManager.GMSchemaEditorCs.CoordSysHelperbase.ConvertCSToWkt(name);
        }

        public static bool IsPossiblyWkt(string wkt)
        {
            // This forwards to the WKT check.
            return Autodesk.GeoSpatialManager.GMSchemaEditorCs.CoordSysHelperbase.IsPossiblyWkt(wkt);
        }

        public static bool CheckForSupportedWktBasedCoordsys(string cs, bool showDialog)
        {
            // A null result means the coordinate system is unsupported. With showDialog false the
            // caller gets only the false return, and no message box is shown.
            string resultWkt = Autodesk.GeoSpatialManager.GMSchemaEditorCs.CoordSysHelperbase.CheckForSupportedWktBasedCoordsys(cs);
            if (resultWkt == null && showDialog)
                MessageBox.Show(LocalizedStrings.GetString("CoordinateSystem.Unsupported"));
            return (resultWkt != null);
        }

        public static bool IsPossiblySRID(string cs)
        {
            return Autodesk.GeoSpatialManager.GMSchemaEditorCs.CoordSysHelperbase.IsPossiblySRID(cs);        
        }

        public static string ConvertSRIDToWkt(string cs)
        {
            return Autodesk.GeoSpatialManager.GMSchemaEditorCs.CoordSysHelperbase.ConvertSRIDToWkt(cs);
        }
    }
}
