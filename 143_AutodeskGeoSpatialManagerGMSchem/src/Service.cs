/*
 * A connectable service item under a provider. It stores connection details set by its callers,
 * and its connected flag decides which commands it offers. While disconnected it offers only
 * Connect; once connected it offers Disconnect, DataStore.New and DataResource.Show. FindDataStore
 * looks up a child data store by name. GetFeatureSourceCollection opens a session on the service
 * through the parent provider's driver and adds it to the collection it is given.
 */
using System.Text;
using OSGeo.FDO.Connections;
using Autodesk.Gis.Fdo.Providers.Oracle.Overrides;
using OSGeo.FDO.Providers.MySQL.Overrides;
using Autodesk.Gis.Fdo.Providers.SQLServer.Overrides;
using OSGeo.FDO.Providers.SQLServerSpatial.Overrides;
using OSGeo.FDO.Providers.Rdbms.Overrides;
using OSGeo.FDO.Connections.Capabilities;
using OSGeo.FDO.Schema;
using System.Xml.Xsl;
using System.IO;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor {
    public class Service : Item {
        /// <summary>
        /// Starts false. Only the IsConnected setter changes it, and EnumerateCommands reads it to
        /// choose the command list.
        /// </summary>
        private bool m_isConnected;
        private string serviceName;
        private string dataStoreName;
        private string connectionName;
        private string username;
        private string password;
        private bool m_isAutomaticPasswd;


        public override ItemTreeNode CreateTreeNode() {
            return new ServiceNode(this);
        }

        public Service(Item parent, string internalName, string name, string desc)
            : base(parent, internalName, name, desc, true) {
            m_isConnected = false;
            m_isAutomaticPasswd = false;
        }

        public override bool Accept(IVisitor visitor, OperatorMode mode, params object[] args) {
            return visitor.VisitService(this, mode, args);
        }

        public override string[] EnumerateCommands() {
            if (m_isConnected) {
                return new string[] { "DataResource.Disconnect"
                                     ,"DataStore.New"
                                     ,"DataResource.Show"
                                    };
            } else {
                return new string[] { "DataResource.Connect" };
            }
        }

        public override string ChildTypeName {
            get {
                return LocalizedStrings.GetString("Default.DataStoreName");
            }
        }

        public bool IsConnected {
            get {
                return m_isConnected;
            }
            set {
                m_isConnected = value;
            }
        }

        public string ServiceName{
            get {
                return serviceName;
            }
            set { 
                serviceName = value;
            }
        }

        public string DataStoreName
        {
            get
            {
                return dataStoreName;
            }
            set
            {
                dataStoreName = value;
            }
        }

        public string ConnectionName
        {
            get
            {
                return connectionName;
            }
            set
            {
                connectionName = value;
            }
        }

        public string Username
        {
            get
            {
                return username;
            }
            set
            {
                username = value;
            }
        }

        public string Password
        {
            get
            {
                return password;
            }
            set
            {
                password = value;
            }
        }
        /// <summary>
        /// Tell if the service is created by an auto save process or not.
        /// </summary>
        public bool AutoSave {
            get {
                return m_isAutomaticPasswd;
            }
            set {
                m_isAutomaticPasswd = value;
            }
        }
        public DataStore FindDataStore(string dataStoreName) {
            // A null or empty name matches nothing and returns null.
            if (dataStoreName == null || dataStoreName == "") {
                return null;
            }
            foreach (Item item in this.Children) {
                // Matching on Name is exact and case-sensitive. The first matching child is cast
                // to DataStore, which throws InvalidCastException if that child is another item
                // type.
                if (item.Name == dataStoreName) {
                    return (DataStore)item;
                }
            }
            return null;
        }

        public IGWSFeatureSourceCollection GetFeatureSourceCollection(IGWSFeatureSourceCollection collection) {
            // The parent must be a Provider, or the cast throws. Its DriverString selects the
            // feature source implementation.
            IGWSFeatureSource fs = IGWSFeatureSource.Create(((Provider)Parent).DriverString);
            IGWSConnectionParameters cp = new IGWSConnectionParameters();
            // The connection parameters come from ServiceName, Username and Password as set on
            // this item, not from its Name.
            cp.Insert("service", ServiceName);
            cp.Insert("user", Username);
            cp.Insert("password", Password);
            // Connects and starts a session before adding the source, so the collection receives a
            // live source keyed by this item's Name. The same collection object is returned.
            fs.Connect(cp);
            fs.StartSession();
            collection.Add(this.Name, fs);
            return collection;
        }
    }
}
