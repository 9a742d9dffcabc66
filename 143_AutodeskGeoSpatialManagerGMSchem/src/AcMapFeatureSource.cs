/*
 * Stores named feature source descriptors in a Hashtable-backed collection, each descriptor a
 * read-only set of three strings: feature class, provider and data store.
 * AcMapFeatureSourceManager builds that collection on the first request and returns the same
 * instance on every later call. The AcDbDatabase argument is not read, and AcDbDatabase itself
 * holds no state.
 */
using System;
using System.Collections.Generic;
using System.Collections;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    #region AcDbDatabase

    public class AcDbDatabase
    {
        public AcDbDatabase()
        {
        }
    }

    #endregion

    #region FeatureSourceDescriptor

    public class FeatureSourceDescriptor
    {
        private String featureClass;
        private String provider;
        private String dataStore;

        public FeatureSourceDescriptor(string featureClass, string provider, string dataStore)
        {
            this.featureClass = featureClass;
            this.provider = provider;
            this.dataStore = dataStore;
        }

        public string FeatureClass
        {
            get { return featureClass; }
        }

        public string Provider
        {
            get { return provider; }
        }

        public string DataStore
        {
            get { return dataStore; }
        }
    }

    #endregion

    #region AcMapFSDCollection

    public class AcMapFSDCollection
    {
        /// <summary>
        /// Keyed by descriptor name; Hashtable throws ArgumentNullException for a null key.
        /// </summary>
        private Hashtable featureSourceDescriptorCollection;

        public AcMapFSDCollection()
        {
            featureSourceDescriptorCollection = new Hashtable();
        }

        public string[] Names
        {
            get
            {
                // Keys come out in Hashtable enumeration order, which is neither sorted nor
                // insertion order.
                string[] names = new string[featureSourceDescriptorCollection.Count];
                featureSourceDescriptorCollection.Keys.CopyTo(names, 0);
                return names;
            }
        }

        public FeatureSourceDescriptor Get(string name)
        {
            // Returns null for a name that was never added or has been removed.
            return (FeatureSourceDescriptor)(featureSourceDescriptorCollection[name]);
        }

        public void Add(string name, FeatureSourceDescriptor fsd)
        {
            // Throws ArgumentException if the name is already present; Update replaces an existing
            // entry instead.
            featureSourceDescriptorCollection.Add(name, fsd);
        }

        public void Remove(string name)
        {
            // Removing a name that is not present does nothing.
            featureSourceDescriptorCollection.Remove(name);
        }

        public void Update(string name, FeatureSourceDescriptor fsd)
        {
            // Indexer assignment overwrites an existing entry or adds a new one, so it never fails
            // on a duplicate name.
            featureSourceDescriptorCollection[name] = fsd;
        }
    }
    #endregion

    #region AcMapFeatureSourceManager

    public class AcMapFeatureSourceManager
    {
        private AcMapFSDCollection collection;

        public AcMapFSDCollection GetFSDCollection(AcDbDatabase db)
        {
            // The collection is created once per manager instance and reused, whatever database is
            // passed.
            if (collection == null)
            {
                collection = new AcMapFSDCollection();
            }
            return collection;
        }
    }

    #endregion
}
