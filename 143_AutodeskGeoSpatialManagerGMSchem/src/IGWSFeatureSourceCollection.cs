/*
 * Maps names to feature sources in a Hashtable. Find returns null for an unknown name, and Add
 * throws ArgumentException on a duplicate one.
 */
using System.Collections;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class IGWSFeatureSourceCollection
    {
        private Hashtable featureSourceCollection;

        public IGWSFeatureSourceCollection()
        {
            featureSourceCollection = new Hashtable();
        }

        public string[] Names
        {
            get
            {
                // Names come back in Hashtable enumeration order, not in the order they were
                // added.
                string[] names = new string[featureSourceCollection.Count];
                featureSourceCollection.Keys.CopyTo(names, 0);
                return (names);
            }
        }

        public IGWSFeatureSource Find(string name)
        {
            return (IGWSFeatureSource)(featureSourceCollection[name]);
        }

        public void Add(string name, IGWSFeatureSource featureSource)
        {
            featureSourceCollection.Add(name, featureSource);
        }
    }
}
