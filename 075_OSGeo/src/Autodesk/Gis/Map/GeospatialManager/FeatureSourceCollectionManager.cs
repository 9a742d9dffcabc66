/*
 * Lazily creates one static IGWSFeatureSourceCollection on the first call to
 * GetFeatureSourceCollection and returns that same instance on every later call.
 */
namespace Autodesk.Gis.Map.GeospatialManager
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
