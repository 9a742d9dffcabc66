using System.Collections;

namespace Autodesk.Spatial.Studio.Fdo
{
    /// <summary>
    /// This class is used to store the spatial context information which is found within the 
    /// configurations.xml file.
    /// </summary>
    public class SpatialContextsConfiguration
    {
        /// <summary>
        /// Untyped list; callers are expected to add SpatialContextConfiguration entries, but
        /// nothing here enforces it.
        /// </summary>
        System.Collections.ArrayList spatialContexts;

        /// <summary>
        /// Constructor creates the array list
        /// </summary>
        public SpatialContextsConfiguration()
        {
            // Created eagerly, so SpatialContexts is never null and an empty configuration gives
            // an empty list.
            spatialContexts = new System.Collections.ArrayList();
        }

        /// <summary>
        /// A private data access function
        /// </summary>
        /// <returns></returns>
        public System.Collections.ArrayList SpatialContexts { get { return spatialContexts; } }
    }
}
