// Stand-in for the map add-on's older managed data API (Autodesk.Gis.Map.Connection, .Workspace,
// .ObjectData, .ObjectDataEx): a session on a drawing, the drawing's map project with its data
// connections, data table and drawing-file manager. Data stores are made through the feature data
// library (stubs/OSGeo.FDO), in the file the data-store properties name.
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Gis.Map.ObjectData;
using Autodesk.Gis.Map.Workspace;
using OSGeo.FDO.ClientServices;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.DataStore;

namespace Autodesk.Gis.Map.Connection
{
    public enum Providers { Sdf, SHP, SQLite }

    /// <summary>Data-store properties by name.</summary>
    public class FdoDataStorePropertyDictionary
    {
        internal readonly Dictionary<string, string> Values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        public void SetProperty(string name, string value) { Values[name] = value; }
    }

    /// <summary>A data store made by the session: its name, provider and connection string.</summary>
    public class DataConnection
    {
        internal DataConnection(string name, string providerName, string connectionString)
        {
            Name = name; ProviderName = providerName; ConnectionString = connectionString;
        }
        public string Name { get; private set; }
        public string ProviderName { get; private set; }
        public string ConnectionString { get; private set; }
    }

    /// <summary>The map add-on's session on one drawing.</summary>
    public class AECSession
    {
        private static readonly ConditionalWeakTable<Database, MgMapApplication> applications = new ConditionalWeakTable<Database, MgMapApplication>();

        public AECSession(Database database) { MapApplication = applications.GetValue(database, d => new MgMapApplication(d)); }

        public MgMapApplication MapApplication { get; private set; }

        /// <summary>
        /// Creates the data store in the file named by DefaultFileLocation (the file, not its folder,
        /// for every provider here) and answers its connection.
        /// </summary>
        public DataConnection CreateDataStore(Providers provider, string name, FdoDataStorePropertyDictionary properties)
        {
            string providerName = provider == Providers.SHP ? "OSGeo.SHP" : provider == Providers.SQLite ? "OSGeo.SQLite" : "OSGeo.SDF";
            string file = properties.Values["DefaultFileLocation"];
            var conn = FeatureAccessManager.GetConnectionManager().CreateConnection(providerName);
            var create = (ICreateDataStore)conn.CreateCommand(CommandType.CommandType_CreateDataStore);
            create.DataStoreProperties.SetProperty("File", file);
            create.Execute();
            return new DataConnection(name, providerName, "File=" + file);
        }
    }
}

namespace Autodesk.Gis.Map.Workspace
{
    /// <summary>The application object of a session: the project of its drawing.</summary>
    public class MgMapApplication
    {
        internal MgMapApplication(Database database) { ActiveProject = new MgProject(database); }
        public MgProject ActiveProject { get; private set; }
    }

    /// <summary>A drawing's map project: its data connections, FDO manager, data manager and drawing files.</summary>
    public class MgProject
    {
        private static int lastTaskId;
        internal static readonly List<MgProject> All = new List<MgProject>();

        internal MgProject(Database database)
        {
            Database = database;
            TaskId = ++lastTaskId;
            Connections = new ConnectionCollection();
            FDOMgr = new FdoManager();
            DataManager = new DataManager();
            DwgFileMgr = new DwgFileManager(this);
            lock (All) All.Add(this);
        }

        internal Database Database { get; private set; }
        public int TaskId { get; private set; }
        public ConnectionCollection Connections { get; private set; }
        public FdoManager FDOMgr { get; private set; }
        public DataManager DataManager { get; private set; }
        public DwgFileManager DwgFileMgr { get; private set; }
        /// <summary>True once the project has a data connection.</summary>
        public bool ReferencingFDO { get { return Connections.Count > 0; } }
        public bool IsActive { get; private set; }
        public string ActiveConnection { get; set; }
        public void Activate() { IsActive = true; }
    }

    public class ConnectionCollection : List<FdoConnection>
    {
        /// <summary>Adds the data store's connection; null when the project has one of that name.</summary>
        public FdoConnection AddConnection(Connection.DataConnection dataConnection)
        {
            if (Exists(c => c.Name == dataConnection.Name))
                return null;
            var connection = new FdoConnection(dataConnection);
            Add(connection);
            return connection;
        }
    }

    /// <summary>A data connection of a project.</summary>
    public class FdoConnection
    {
        internal FdoConnection(Connection.DataConnection dataConnection) { DataConnection = dataConnection; }
        internal Connection.DataConnection DataConnection { get; private set; }
        public string Name { get { return DataConnection.Name; } }
        public bool IsActive { get; private set; }
        public void Activate() { IsActive = true; }
    }

    /// <summary>The project's FDO settings: the data table and the extent new spatial contexts take.</summary>
    public class FdoManager
    {
        public ObjectData.Table DataTable { get; } = new ObjectData.Table();
        /// <summary>0 dynamic, 1 static.</summary>
        public int ExtentType { get; set; }
        public byte[] Extent { get; set; }
    }

    public class DataManager
    {
        public AcMapDMElement[] SymbolComponents { get; set; } = new AcMapDMElement[0];
        public clsFDOAuxiliaryProperties[] AuxProps { get; set; }
    }

    /// <summary>A symbol component of the project's display.</summary>
    public class AcMapDMElement { }

    /// <summary>An auxiliary property set of the project's feature classes.</summary>
    public class clsFDOAuxiliaryProperties { }

    /// <summary>The project's drawing files: the drawing attached, the freestanding one and its connection.</summary>
    public class DwgFileManager
    {
        private readonly MgProject project;
        internal DwgFileManager(MgProject project) { this.project = project; }

        public string FreestandingDwgFile { get; set; }
        public FreestandingConnection FreestandingFeatureConnection { get; } = new FreestandingConnection();
        public string AttachedFile { get; private set; }
        public void Attach(string fileName, Database database) { AttachedFile = fileName; }
        public void Detach() { AttachedFile = null; }

        /// <summary>
        /// Loads the features of the project's active connection into the session: this stand-in
        /// draws no features, so the ids are those of the features read (none for a new store).
        /// </summary>
        public ObjectIdCollection LoadProjectInSession(int taskId)
        {
            return new ObjectIdCollection();
        }
    }

    public class FreestandingConnection
    {
        public bool IsOpen { get; private set; }
        public void Close() { IsOpen = false; }
    }
}

namespace Autodesk.Gis.Map.ObjectData
{
    /// <summary>Records of the project's data table, one per data link.</summary>
    public class Table
    {
        public readonly List<DataLink> Records = new List<DataLink>();
        public void AddBlankRecord(DataLink link) { Records.Add(link); }
    }

    /// <summary>A link from drawing objects to a data connection.</summary>
    public class DataLink
    {
        public DataLink(string connectionName) { ConnectionName = connectionName; }
        public string ConnectionName { get; private set; }
    }
}
