/*
 * Opens FDO connections for provider and data store nodes of the schema tree and fills in the
 * nodes found through them. VisitRDBMSProvider connects to a service whose vendor is "Oracle",
 * creates the service node and one data store node per listed data store, and loads schemas only
 * into the store whose name matches the requested one. VisitDataStore reconnects a single existing
 * store. Both go through ConnectOracle, which registers an opened feature source with the shared
 * IGWS collection, and through ListDataStoreElements, which adds a Schema node per described
 * feature schema. The node reached last is kept in target.
 */
using System;
using System.Collections.Generic;

using OSGeo.FDO.Connections.Capabilities;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.DataStore;
using Autodesk.Gis.Map.Constants;
using Autodesk.GeoSpatialManager.FdoSchemaUtil;
using OSGeo.FDO.Schema;


namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// Connct visitor, Used for connnection open and close and list sub nodes
    /// </summary>
    public class ConnectVisitor : BaseVisitor,IVisitor
    {
        /// <summary>
        /// The shared workspace whose FeatureSourceCollection receives each feature source that
        /// opens successfully.
        /// </summary>
        private IGWS gws;

        public ConnectVisitor(IGWS gws)
        {
            this.gws = gws;
        }

        #region IVisitor Members

        /// <summary>
        /// The copy shares the same workspace and starts with the same target.
        /// </summary>
        public IVisitor Clone()
        {
            ConnectVisitor visitor = new ConnectVisitor(gws);
            visitor.target = this.target;
            visitor.gws = this.gws;
            return visitor;
        }

        /// <summary>
        /// Requires the store's parent to be a Service under an RDBMSProvider, and args to hold at
        /// least 11 entries. args[10] is the connection name and args[0] the data store name passed
        /// to ConnectOracle; the credentials come from the parent service node.
        /// </summary>
        public bool VisitDataStore(DataStore store, OperatorMode mode, params object[] args)
        {
            Item item = store.Parent;
            if (item is Service)
            {
                Service service = (Service)item;
                // The cast throws InvalidCastException if the service does not sit under an
                // RDBMSProvider.
                RDBMSProvider provider = (RDBMSProvider)item.Parent;
                if (provider.Vendor.Equals("Oracle"))
                {
                    string connectionName = (string)args[10];
                    // Any exception from ConnectOracle leaves IsConnected and FDOConnection
                    // unchanged, because they are set only after it returns.
                    IConnection conn = ConnectOracle(gws, connectionName, service.ServiceName, service.Username,
                        service.Password, (string)args[0]);
                    target = store;
                    // All operation is successful ,Set IsConnected setting 
                    store.IsConnected = true;
                    // Set datastore object store FDOConnection 
                    store.FDOConnection = conn;

                    ListDataStoreElements(store, conn);
                    return true;
                }
            }
            // A parent that is not a Service, or a vendor other than "Oracle", is reported as not
            // handled.
            return false;
        }

        /// <summary>
        /// Feature classes, file based providers, properties, schemas, schema files, services and
        /// schema file homes are not handled by this visitor and return false.
        /// </summary>
        public bool VisitFeatureClass(FeatureClass feature, OperatorMode mode, params object[] args)
        {
            return false;
        }

        public bool VisitFileBasedProvider(FileBasedProvider provider, OperatorMode mode, params object[] args)
        {
            return false;  
        }

        public bool VisitProperty(Property property, OperatorMode mode, params object[] args)
        {
            return false;
        }

        /// <summary>
        /// args[0] is the service name, args[1] the expected data store, args[2] the connection
        /// name, args[3] the username and args[4] the password; the whole args array is also passed
        /// to VisitorHelper.CreateService.
        /// </summary>
        public bool VisitRDBMSProvider(RDBMSProvider provider, OperatorMode mode, params object[] args)
        {
            if (provider.Vendor.Equals("Oracle"))
            {
                string expectedDataStore = (string)args[1];
                string connectionName = (string)args[2];
                
                IConnection conn = ConnectOracle(gws, connectionName, (string)args[0],
                    (string)args[3], (string)args[4], (string)args[1]);

                // Service is the service of connected DBMS engine. 
                Service service = VisitorHelper.CreateService(provider, args);

                // All operation is successful ,Set IsConnected setting 
                service.IsConnected = true;
                // Only FDO-enabled data stores are listed, because the flag is false.
                List<string> names = ListDataStores(conn,false);
                target = service;
                // Names are compared case-insensitively, so a listed "GIS" matches an expected
                // "gis". That store gets the open connection and becomes target, while every other
                // store is created with no connection.
                bool validated = false;
                foreach (string item in names)
                {
                    // create datastore Node
                    if (item.ToLower() == expectedDataStore.ToLower())
                    {
                        validated = true;
                        DataStore store = new DataStore(service, item, item, conn, true, true);
                        target = store;
                        ListDataStoreElements(store, conn);
                    }
                    else
                    {
                        new DataStore(service, item, item, null, false, true);
                    }
                }
                // With no matching store the connection is closed, target stays on the service
                // node, and the method still returns true.
                if (!validated)
                {
                     conn.Close();
                }
                return true;
            }
            return false;
        }

        public bool VisitSchema(Schema schema, OperatorMode mode, params object[] args)
        {
            return false;
        }

        public bool VisitSchemaFile(SchemaFile file, OperatorMode mode, params object[] args)
        {
            return false;
        }

        public bool VisitService(Service service, OperatorMode mode, params object[] args)
        {
            return false;
        }

        public bool VisitSchemaFileHome(SchemaFileHome home, OperatorMode mode, params object[] args)
        {
            return false;
        }


        #endregion

        /// <summary>
        /// Adds one Schema node under the store for each feature schema that the connection
        /// describes.
        /// </summary>
        private static void ListDataStoreElements(DataStore store, IConnection conn)
        {
            //Store Schemas and FeatureClass in DataStore object of the plugin .
            List<FeatureSchema> schemas = ListSchemas(conn);
            foreach (FeatureSchema s in schemas)
            {
                new Schema(store, s, null, true);
            }
        }

        /// <summary>
        /// Builds Username, Password and Service parameters, adding DataStore only when the name is
        /// not empty, then connects and starts a session. An open connection registers the feature
        /// source in the workspace under connectionName, and a pending one is returned without
        /// being registered. Closed, busy or unknown states raise ErrorException or
        /// WarningException.
        /// </summary>
        public static IConnection ConnectOracle(IGWS gws, string connectionName, string service, string username, string password, string datastore)
        {
            string provider = "Autodesk.Oracle.3.0";
            IGWSFeatureSource fs = IGWSFeatureSource.Create(provider);
            IGWSConnectionParameters conParams = new IGWSConnectionParameters();
            conParams.Insert("Username", username);
            conParams.Insert("Password", password);
            conParams.Insert("Service", service);
            if (datastore != "")
            {
                conParams.Insert("DataStore", datastore);
            }
            // Connect runs outside the try block, so an FDO exception here reaches the caller
            // unconverted.
            fs.Connect(conParams);
            IGWSFeatureSourceSession session = null;
            IConnection conn = null;
            ConnectionState state = ConnectionState.ConnectionState_Closed;
            try
            {
                //start session
                session = fs.StartSession();
                conn = session.Connection;
                state = conn.ConnectionState;
                switch (state)
                { 
                    case ConnectionState.ConnectionState_Closed:
                        throw new ErrorException("Connection closed");
                    case ConnectionState.ConnectionState_Open:
                        IGWSFeatureSourceCollection col = gws.FeatureSourceCollection;
                        col.Add(connectionName, fs);
                        break;
                    case ConnectionState.ConnectionState_Pending:
                        break;
                    case ConnectionState.ConnectionState_Busy:
                        throw new WarningException("Connection busy");

                    default:
                        throw new ErrorException("Unexpected exception");
                }
            }
            catch (OSGeo.FDO.Common.Exception e)
            {
                // FDO exceptions from starting the session or reading its state are rethrown as
                // ErrorException with the same message.
                throw new ErrorException(e.Message);
            }
            return conn;
        }

        /// <summary>
        /// Returns the names in reader order; the reader is closed and the command disposed once
        /// all rows are read.
        /// </summary>
        public static List<string> ListDataStores(IConnection connection, bool IncludeNonFdoEnabledDatastores)
        {
            IListDataStores command =(IListDataStores) connection.CreateCommand(CommandType.CommandType_ListDataStores); 
            command.IncludeNonFdoEnabledDatastores = IncludeNonFdoEnabledDatastores;
            IDataStoreReader dataStoreReader = command.Execute();
            List<string> datastores = new List<string>();
            while (dataStoreReader.ReadNext())
            {
                datastores.Add(dataStoreReader.GetName());
            }
            dataStoreReader.Close();
            command.Dispose();

            return datastores;
        }

        /// <summary>
        /// Copies every schema returned by a DescribeSchema command that has no schema name set;
        /// FDO exceptions become ErrorException.
        /// </summary>
        public static List<FeatureSchema> ListSchemas(IConnection connection)
        {
            try
            {
                List<FeatureSchema> schemaList = new List<FeatureSchema>();
                OSGeo.FDO.Commands.Schema.IDescribeSchema descCmd = (OSGeo.FDO.Commands.Schema.IDescribeSchema)connection.CreateCommand(CommandType.CommandType_DescribeSchema);
                FeatureSchemaCollection schemas = descCmd.Execute();
                foreach (FeatureSchema fs in schemas)
                {
                    schemaList.Add(fs);
                }
                return schemaList;
            }
            catch (OSGeo.FDO.Common.Exception e)
            {
                throw new ErrorException(e.Message);
            }
        }
    }
}
