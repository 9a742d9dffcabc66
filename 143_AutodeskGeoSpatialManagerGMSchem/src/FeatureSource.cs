/*
 * IGWS owns one feature source collection, built in its constructor and exposed through a
 * read-only property. IGWSConnectionParameters collects name/value strings, which
 * IGWSFeatureSource.Connect passes to a session that copies them into an FDO connection.
 */
using System.Collections;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class IGWS
    {
        private IGWSFeatureSourceCollection collection;

        public IGWS()
        {
            collection = new IGWSFeatureSourceCollection();
        }

        public IGWSFeatureSourceCollection FeatureSourceCollection
        {
            get { return collection; }
        }
    }

    public class IGWSConnectionParameters
    {
        private Hashtable m_name2value;

        public IGWSConnectionParameters()
        {
            m_name2value = new Hashtable();
        }

        public void Insert(string name, string value)
        {
            // Hashtable.Add throws ArgumentException when the same name is inserted twice.
            m_name2value.Add(name, value);
        }

        public Hashtable Name2ValueMap
        {
            get
            {
                return m_name2value;
            }
        }
    }
}
