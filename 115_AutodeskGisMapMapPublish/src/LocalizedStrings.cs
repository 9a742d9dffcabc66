/*
 * Looks up localized text by key through one shared ResourceManager reading this assembly's
 * embedded string resources.
 */
using System.Resources;

namespace Autodesk.Gis.Map.MapPublish
{
  public class LocalizedStrings
  {
    private static ResourceManager rm = new ResourceManager("Autodesk.Gis.Map.MapPublish.LocalizedStrings", System.Type.GetType("Autodesk.Gis.Map.MapPublish.LocalizedStrings").Assembly);

    private LocalizedStrings()
    {
    }

    public static string GetString(string id)
    {
      // Uses the current UI culture; a missing key returns null.
      return LocalizedStrings.rm.GetString(id);
    }
  }
}
