// Stand-in for the map add-on's coordinate-system dialog (Autodesk.Gis.UI.CoordinateSystem): it takes the
// code from the command line and answers the WKT of the map server stand-in's coordinate-system catalog.
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using OSGeo.MapGuide;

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
            wkt = code.Length == 0 ? "" : new MgCoordinateSystemFactory().ConvertCoordinateSystemCodeToWkt(code);
        }
    }
}
