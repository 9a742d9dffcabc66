using System;
using System.Collections;

namespace Autodesk.Gis.Map.GeospatialManager
{
    /// <summary>
    /// Each IGWS owns its own collection, separate from the static one that
    /// FeatureSourceCollectionManager hands out.
    /// </summary>
    public class IGWS 
    {
        private  IGWSFeatureSourceCollection collection;

        public IGWS()
        {
            collection = new IGWSFeatureSourceCollection();
        }

        public IGWSFeatureSourceCollection FeatureSourceCollection
        {
            get
            {
                return this.collection;
            }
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
            // Hashtable.Add throws ArgumentException for a name already present and
            // ArgumentNullException for a null name.
            m_name2value.Add(name,value);
        }

        public Hashtable Name2ValueMap
        {
            get
            {
                return m_name2value;
            }
        }
    }

    public class IGWSFeatureSourceSession
    {
        /// <summary>
        /// True means the wrapped connection is treated as open; StartTransaction and
        /// CloseTransaction call Open or Close only when this flag says the state must change.
        /// </summary>
        private bool isConnected;

        public IGWSFeatureSourceSession(OSGeo.FDO.Connections.IConnection connection)
        {
            this.connection = connection;
            // The flag starts true without calling Open, so a StartTransaction right after
            // construction does nothing, and the first CloseTransaction closes the connection.
            isConnected = true;
        }

        private OSGeo.FDO.Connections.IConnection connection;
        public OSGeo.FDO.Connections.IConnection Connection
        {
            get
            {
                return this.connection;
            }
        }

        /// <summary>
        /// Opens only when a previous CloseTransaction left the flag false; repeated calls while
        /// open are no-ops.
        /// </summary>
        public void StartTransaction()
        {
            if (!isConnected)
            {
                connection.Open();
                isConnected = true;
            }
        }

        /// <summary>
        /// Closes at most once per open period; a second call does nothing until StartTransaction
        /// reopens the connection.
        /// </summary>
        public void CloseTransaction()
        {
            if (isConnected)
            {
                connection.Close();
                isConnected = false;
            }
        }
    }

    public class IGWSFeatureSource 
    {
        private IGWSFeatureSourceSession session;
        private OSGeo.FDO.Connections.IConnection connection;
        /// <summary>
        /// This flag is separate from the session's own flag; Connect and Disconnect set it, and it
        /// is not read back from the session.
        /// </summary>
        private bool isConnected;
        private string provider;
        private string[] m_names;

        public static IGWSFeatureSource Create(OSGeo.FDO.Connections.IConnection connection)
        {
            return new IGWSFeatureSource(connection);
        }

        public IGWSFeatureSource(OSGeo.FDO.Connections.IConnection connection)
        {
            this.connection = connection;
        }

        /// <summary>
        /// Stores only the provider, leaving connection and session null, so a later Connect would
        /// wrap a null connection.
        /// </summary>
        private IGWSFeatureSource(string provider) 
        {
            this.provider = provider;
        }

        /// <summary>
        /// The first call wraps the connection in a new session without calling Open; each later
        /// call goes through StartTransaction, which reopens the connection only if Disconnect
        /// closed it.
        /// </summary>
        public void Connect()
        {
            if (session == null)
                session = new IGWSFeatureSourceSession(connection);
            else
                session.StartTransaction();
            isConnected = true;
        }

        public IGWSFeatureSourceSession StartSession()
        {           
            // Throws NullReferenceException if Connect has not run yet, since the session is
            // created only there.
            session.StartTransaction();
             return session;
        }

        public void Disconnect()
        {
            // Like StartSession, this needs an earlier Connect, or the session is still null.
            session.CloseTransaction();
            isConnected = false;
        }

        public string[] LayerNames
        {
            get
            {
                return m_names;
            }
            set
            {
                m_names = value;
            }
        }

        public bool IsConnected 
        {
            get
            {
                return isConnected;
            }
        }


    }

    public class IGWSFeatureSourceCollection
    {
        private Hashtable featureSourceCollection;

        public IGWSFeatureSourceCollection()
        {
            featureSourceCollection =new Hashtable();
        }

        public String[] Names
        {
            get
            {
                // Copies the keys into a new array, so changes to the returned array don't touch
                // the collection; the order follows Hashtable enumeration, not the order of
                // insertion.
                String[] names = new string[featureSourceCollection.Count];
                featureSourceCollection.Keys.CopyTo(names, 0);
                return names;
            }
        }

        public IGWSFeatureSource Find(string name)
        {
            // The Hashtable indexer returns null for an unknown name, so Find returns null rather
            // than throwing.
            return (IGWSFeatureSource) featureSourceCollection[name];
        }

        public void Add(string name,IGWSFeatureSource featureSource)
        {
            // A duplicate name throws ArgumentException; there is no replace method here, unlike
            // AcMapFSDCollection.Update.
            featureSourceCollection.Add(name, featureSource);
        }
    }


    public class AcDbDatabase
    { 

    }

    public class FeatureSourceDescriptor
    {
        private string featureClass;
        private string provider;
        private string dataStore;

        public FeatureSourceDescriptor(string featureClass, string provider, string dataStore)
        {
            this.featureClass = featureClass;
            this.provider = provider;
            this.dataStore = dataStore;
        }

        /// <summary>
        /// The Feature Class 'name' within the server for this Feature Source.  The name must contain the Schema name 
        /// [Schema].[FeatureClass] if the Schema is not the default Schema.
        /// </summary>
        public String FeatureClass
        {
            get
            {
                return featureClass;
            }
        }
        /// <summary>
        /// The Feature Provider for this Feature Source eg. SDF, ArcSDE, LogicalFactory
        /// </summary>
        public String Provider
        {
            get
            {
                return provider;
            }
        }
        /// <summary>
        /// The Data Store name where this Feature Source resides eg. SDF File or ArcSDE Database name
        /// </summary>
        public String DataStore
        {
            get
            {
                return dataStore;
            }
        }
    }

    public class AcMapFSDCollection
    {
        private Hashtable featureSourceDescriptorCollection;

        public AcMapFSDCollection()
        {
            featureSourceDescriptorCollection = new Hashtable();
        }

        public String[] Names
        {
            get
            {
                String[] names = new string[featureSourceDescriptorCollection.Count];
                featureSourceDescriptorCollection.Keys.CopyTo(names, 0);
                return names;
            }
        }

        public FeatureSourceDescriptor Get(String name)
        {
            // Returns null when no descriptor is stored under the name.
            return (FeatureSourceDescriptor)featureSourceDescriptorCollection[name];
        }

        public void Add(String name, FeatureSourceDescriptor fsd)
        {
            featureSourceDescriptorCollection.Add(name, fsd);
        }

        public void Remove(String name)
        {
            // Removing a name that isn't present does nothing.
            featureSourceDescriptorCollection.Remove(name);
        }

        public void Update(String name, FeatureSourceDescriptor fsd)
        {
            // The indexer setter adds the entry if it is missing and replaces it if it exists, so
            // unlike Add it never throws on a duplicate name.
            featureSourceDescriptorCollection[name] = fsd;
        }
    }


    public class AcMapFeatureSourceManager
    {
        private AcMapFSDCollection collection;

        public AcMapFeatureSourceManager()
        {
            
        }

        /// <summary>
        /// The database argument is never read: every call on the same manager returns the one
        /// collection created on the first call.
        /// </summary>
        public AcMapFSDCollection GetFSDCollection(AcDbDatabase db)
        {
            if (collection == null)
            {
                collection = new AcMapFSDCollection();
            }
            return collection;
        }
    }
}
