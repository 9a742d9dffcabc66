/*
 * Keeps one process-wide feature source collection in a static field. It is created on the first
 * call, and every later call returns that same instance.
 */
namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    internal class FeatureSourceCollectionManager
    {
        private static IGWSFeatureSourceCollection fsCollection;

        public static IGWSFeatureSourceCollection GetFeatureSourceCollection()
        {
            if (fsCollection == null)
            {
                fsCollection = new IGWSFeatureSourceCollection();
            }
            return fsCollection;
        }
    }
}
