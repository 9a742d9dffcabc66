/*
 * Holds no state; the class offers only a parameterless constructor.
 */
namespace Autodesk.Gis.Map.Platform {
  public class MapApi {
    public MapApi() {
    }
  }
}
