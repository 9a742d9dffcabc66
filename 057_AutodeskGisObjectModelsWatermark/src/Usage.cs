/*
 * Scopes a watermark's Usage element can name; All is its default.
 */
namespace Autodesk.Gis.ObjectModels.WatermarkDefinition
{
    public enum Usage
    {
        WMS,
        Viewer,
        All
    }
}
