// Stand-in for the map add-on's coordinate-system dialog (Autodesk.Gis.UI.CoordinateSystem): it takes the
// code from the command line. There is no coordinate-system catalogue here: a code beginning with LL is
// taken as latitude/longitude on WGS84, any other as a local system in meters, each named by its code.
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;

namespace Autodesk.Gis.UI.CoordinateSystem
{
    public class CoordinateSystemCodeNameClass
    {
        public string Code { get; set; }
        public string Name { get; set; }
    }

    public static class CoordinateSystemManager2009
    {
        public static void GetCoordinateSystems(out CoordinateSystemCodeNameClass codeName, out string wkt)
        {
            PromptResult result = Application.DocumentManager.MdiActiveDocument.Editor.GetString("Coordinate system code: ");
            string code = result.Status == PromptStatus.OK ? result.StringResult.Trim() : "";
            codeName = new CoordinateSystemCodeNameClass { Code = code, Name = code };
            if (code.Length == 0)
                wkt = "";
            else if (code.StartsWith("LL", System.StringComparison.OrdinalIgnoreCase))
                wkt = "GEOGCS[\"" + code + "\",DATUM[\"WGS84\",SPHEROID[\"WGS84\",6378137,298.257223563]],PRIMEM[\"Greenwich\",0],UNIT[\"Degree\",0.0174532925199433]]";
            else
                wkt = "LOCAL_CS[\"" + code + "\",LOCAL_DATUM[\"Local Datum\",0],UNIT[\"Meter\",1.0],AXIS[\"X\",EAST],AXIS[\"Y\",NORTH]]";
        }
    }
}
