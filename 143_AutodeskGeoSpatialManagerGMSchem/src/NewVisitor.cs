/*
 * Creates a new child item under the visited model item and supports undoing and redoing that
 * creation. Each Visit method switches on the operator mode. Foreground execution builds the
 * child, mostly through VisitorHelper, and keeps it in a field. Undo detaches that kept child,
 * redo reattaches it to the same parent, and background execution mostly only logs. Undo and redo
 * read the field set by an earlier foreground execution on the same visitor or a Clone of it, so
 * execution must come first. Visiting a service instead creates an Oracle data store over a live
 * connection and returns a DataStore wrapping it.
 */
using System;
using System.Text;
using OSGeo.FDO.ClientServices;
using Autodesk.Gis.Map.Utilities;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// A visitor for creating new item. It implements functoin to create
    /// new items of schema, feature class, property, data store and service.
    /// </summary>
    public class NewVisitor : BaseVisitor, IVisitor
    {
        /// <summary>
        /// Each field holds the item made by the last foreground execution of its visit method and
        /// is read back by undo and redo; newSchema is shared by VisitDataStore and
        /// VisitSchemaFile, so after both have run, undo acts only on the later one.
        /// </summary>
        private Schema newSchema;
        private DataStore newDataStore;
        private Autodesk.GeoSpatialManager.GMSchemaEditor.FeatureClass newClass;
        private Autodesk.GeoSpatialManager.GMSchemaEditor.Property newProperty;
        private Service newService;
        private SchemaFile newFile;

        /// <summary>
        /// Create an object copying this object.
        /// All current states will be copied.
        /// </summary>
        /// <returns>Copy of this object</returns>
        public IVisitor Clone()
        {
            // Every created-item field and the target are assigned to the new visitor, so undo or
            // redo through the clone acts on the items this visitor created rather than making new
            // ones.
            NewVisitor visitor = new NewVisitor();
            visitor.target = this.target;
            visitor.newSchema = this.newSchema;
            visitor.newDataStore = this.newDataStore;
            visitor.newClass = this.newClass;
            visitor.newProperty = this.newProperty;
            visitor.newService = this.newService;
            visitor.newFile = this.newFile;
            return visitor;
        }

        #region IVisitor for visiting the model

        /// <summary>
        /// Visit the DataStore to create a new schema under it.
        /// </summary>
        /// <param name="store">The DataStore item</param>
        /// <param name="args">Arguments for the new schema</param>
        /// <returns>True as the object is visited</returns>
        public bool VisitDataStore(DataStore store, OperatorMode mode, params Object[] args)
        {
            // Background execution logs only and creates nothing, so undo and redo depend on a
            // prior EXECUTE_FOREGROUND call having filled newSchema.
            switch (mode)
            {
                case OperatorMode.EXECUTE_FOREGROUND:
                    // The new schema is kept so that a later UNDO_FOREGROUND or REDO_FOREGROUND
                    // can detach it and reattach it without creating it again.
                    this.newSchema = VisitorHelper.CreateSchema(store, args);
                    GMErrorHandler.Instance().ConsoleWriteLine("Creating a new schema");
                    break;
                case OperatorMode.EXECUTE_BACKGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("EditVisitor.BackgroundExe"));
                    break;
                case OperatorMode.UNDO_FOREGROUND:
                    // newSchema is null if no foreground execution has run on this visitor or its
                    // source, and this call then throws NullReferenceException.
                    this.newSchema.Detach();
                    GMErrorHandler.Instance().ConsoleWriteLine("Detaching an existent schema");
                    break;
                case OperatorMode.REDO_FOREGROUND:
                    // Reattaches the same schema object under the store passed in, which should be
                    // the store it was created under.
                    this.newSchema.Attach(store);
                    GMErrorHandler.Instance().ConsoleWriteLine("Attaching an existent schema");
                    break;
                default:
                    break;
            }
            // The target is set in every mode, including background and unknown modes, where it is
            // whatever newSchema already holds, which is null on a fresh visitor.
            this.target = newSchema;
            return true;
        }

        /// <summary>
        /// Visit the FeatureClass to create a new property under it.
        /// </summary>
        /// <param name="feature">The Feature Class item.</param>
        /// <returns>True as the object is visited.</returns>
        public bool VisitFeatureClass(FeatureClass feature, OperatorMode mode, params Object[] args)
        {
            switch (mode)
            {
                case OperatorMode.EXECUTE_FOREGROUND:
                    // The created property is kept for later undo and redo, in the same way as the
                    // other created items.
                    this.newProperty = VisitorHelper.CreateProperty(feature, args);
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("VisitClass.Foreground"));
                    break;
                case OperatorMode.EXECUTE_BACKGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("EditVisitor.BackgroundExe"));
                    break;
                case OperatorMode.UNDO_FOREGROUND:
                    // Like the other undo branches, this needs newProperty from an earlier
                    // foreground execution and throws if it is still null.
                    this.newProperty.Detach();
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("Visitor.DetachProperty"));
                    break;
                case OperatorMode.REDO_FOREGROUND:
                    this.newProperty.Attach(feature);
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("Visitor.AttachProperty"));
                    break;
                default:
                    break;
            }
            // After execution, undo or redo the target is the created property, so the caller
            // works with the child rather than the visited class.
            this.target = newProperty;
            return true;
        }

        /// <summary>
        /// Visit the FileBasedProvider to create a new data store under it.
        /// </summary>
        /// <param name="provider">The File Based Provider item.</param>
        /// <returns>True as the object is visited.</returns>
        public bool VisitFileBasedProvider(FileBasedProvider provider, OperatorMode mode, params Object[] args)
        {
            switch (mode)
            {
                case OperatorMode.EXECUTE_FOREGROUND:
                    // The new data store is kept so that undo can detach it and redo can attach it
                    // again under the same provider.
                    this.newDataStore = VisitorHelper.CreateDataStore(provider, args);
                    GMErrorHandler.Instance().ConsoleWriteLine("Creating a new file based data store");
                    break;
                case OperatorMode.EXECUTE_BACKGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("EditVisitor.BackgroundExe"));
                    break;
                case OperatorMode.UNDO_FOREGROUND:
                    this.newDataStore.Detach();
                    GMErrorHandler.Instance().ConsoleWriteLine("Detaching an existent file based data store");
                    break;
                case OperatorMode.REDO_FOREGROUND:
                    this.newDataStore.Attach(provider);
                    GMErrorHandler.Instance().ConsoleWriteLine("Attaching an existent file based data store");
                    break;
                default:
                    break;
            }
            this.target = newDataStore;
            return true;
        }

        /// <summary>
        /// Visit the Property.
        /// </summary>
        /// <param name="property">The Property Item.</param>
        /// <returns>False for not visiting the object.</returns>
        public bool VisitProperty(Property property, OperatorMode mode, params Object[] args)
        {
            // A property has no children, so every mode only logs a message and nothing is
            // created, detached or attached.
            switch (mode)
            {
                case OperatorMode.EXECUTE_FOREGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("VisitProperty.Foreground"));
                    break;
                case OperatorMode.EXECUTE_BACKGROUND:                
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("VisitProperty.BackGround"));
                    break;
                case OperatorMode.UNDO_FOREGROUND:                   
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("VisitProperty.Undo"));                    
                    break;
                case OperatorMode.REDO_FOREGROUND:                    
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("VisitProperty.Redo"));
                    break;
                default:                    
                    break;
            }
            // The target is cleared and false is returned so the caller can tell that no item
            // resulted from this visit.
            this.target = null;
            return false;            
        }

        /// <summary>
        /// Visit the RDBMSProvider to create a new service under it.
        /// </summary>
        /// <param name="provider">The RDBMSProvider item.</param>
        /// <returns>True as the object is visited.</returns>
        public bool VisitRDBMSProvider(RDBMSProvider provider, OperatorMode mode, params Object[] args)
        {
            switch (mode)
            {
                case OperatorMode.EXECUTE_FOREGROUND:
                    // The new service is stored in newService, which the undo and redo branches
                    // below depend on.
                    this.newService = VisitorHelper.CreateService(provider, args);
                    GMErrorHandler.Instance().ConsoleWriteLine("Creating a new service");
                    break;
                case OperatorMode.EXECUTE_BACKGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("EditVisitor.BackgroundExe"));
                    break;
                case OperatorMode.UNDO_FOREGROUND:
                    this.newService.Detach();
                    GMErrorHandler.Instance().ConsoleWriteLine("Detaching an existent service");
                    break;
                case OperatorMode.REDO_FOREGROUND:
                    this.newService.Attach(provider);
                    GMErrorHandler.Instance().ConsoleWriteLine("Attaching an existent service");
                    break;
                default:
                    break;
            }
            this.target = newService;
            return true;
        }

        /// <summary>
        /// Visit the Schema to create a new feature class under it.
        /// </summary>
        /// <param name="schema">The Schema item.</param>
        /// <returns>True as the object is visited.</returns>
        public bool VisitSchema(Schema schema, OperatorMode mode, params Object[] args)
        {
            switch (mode)
            {
                case OperatorMode.EXECUTE_FOREGROUND:
                    // The new feature class is kept in newClass so that undo and redo act on this
                    // same object.
                    this.newClass = VisitorHelper.CreateFeatureClass(schema, args);
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("VisitSchema.ExecForeground"));
                    break;
                case OperatorMode.EXECUTE_BACKGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("EditVisitor.BackgroundExe"));
                    break;
                case OperatorMode.UNDO_FOREGROUND:
                    // Detach needs newClass from an earlier foreground execution; on a visitor
                    // that never executed, this throws.
                    this.newClass.Detach();                    
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("VisitSchema.Undo"));
                    break;
                case OperatorMode.REDO_FOREGROUND:
                    this.newClass.Attach(schema);                   
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("VisitSchema.Redo"));
                    break;
                default:
                    break;
            }
            this.target = newClass;
            return true;
        }

        /// <summary>
        /// Visit the SchemaFile to create a new schema under it.
        /// </summary>
        /// <param name="file">The SchemaFile item.</param>
        /// <returns>True as the object is visited.</returns>
        public bool VisitSchemaFile(SchemaFile file, OperatorMode mode, params Object[] args)
        {
            switch (mode)
            {
                case OperatorMode.EXECUTE_FOREGROUND:
                    // This writes the same newSchema field as VisitDataStore, so undo after this
                    // visit detaches the schema created under the file.
                    this.newSchema = VisitorHelper.CreateSchema(file, args);
                    GMErrorHandler.Instance().ConsoleWriteLine("Creating a new shcema under a schema file");
                    break;
                case OperatorMode.EXECUTE_BACKGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("EditVisitor.BackgroundExe"));
                    break;
                case OperatorMode.UNDO_FOREGROUND:
                    this.newSchema.Detach();
                    GMErrorHandler.Instance().ConsoleWriteLine("Detaching an existent schema under a schema file");
                    break;
                case OperatorMode.REDO_FOREGROUND:
                    this.newSchema.Attach(file);
                    GMErrorHandler.Instance().ConsoleWriteLine("Attaching an existent shcema under a schema file");
                    break;
                default:
                    break;
            }
            this.target = newSchema;
            return true;
        }

        /// <summary>
        /// Visit the Service to create a new Oracle data store under it.
        /// </summary>
        /// <param name="service">The Service item.</param>
        /// <returns>True if a data store was created or nothing was to do, false otherwise.</returns>
        public bool VisitService(Service service, OperatorMode mode, params Object[] args)
        {
            // Both execute modes create the data store here, unlike the other visit methods, where
            // background execution only logs.
            switch (mode)
            {
                case OperatorMode.EXECUTE_FOREGROUND:
                case OperatorMode.EXECUTE_BACKGROUND:
                    // Only a service whose parent is an RDBMSProvider with Vendor exactly equal to
                    // "Oracle" gets a data store; any other parent returns false and leaves the
                    // target unchanged.
                    RDBMSProvider provider = service.Parent as RDBMSProvider;
                    if (provider != null && provider.Vendor == "Oracle")
                    {
                        //Open the connection first
                        OSGeo.FDO.Connections.IConnection conn = 
                            CreateOracleDataStore(
                            service, (String)args[0], (String)args[2], (String)args[1], 
                            "", (String)args[9]);                        
                        // The args array is read by position: args[0] name, args[1] password,
                        // args[2] description, args[9] tablespace; fewer than ten elements throws
                        // IndexOutOfRangeException, and non-string values throw
                        // InvalidCastException.
                        DataStore store = new DataStore(service,
                            (String)args[0], (String)args[2], conn, true, true);
                        // The wrapper is built on the connection already opened against the new
                        // data store, and EditDataStore is then given the full args array.
                        VisitorHelper.EditDataStore(store, args, true);
                        this.target = store;
                        return true;
                    }
                    return false;
                // Undo and redo are not supported for this visit; false is returned and the target
                // is left as it was.
                case OperatorMode.UNDO_FOREGROUND:
                case OperatorMode.REDO_FOREGROUND:
                    return false;
            }
            // Only a mode outside the four handled cases reaches here, returning true without
            // touching the target.
            return true;
        }

        /// <summary>
        /// Opens a connection with the service's credentials, creates the named data store through
        /// an FDO create-data-store command, then points the connection at that store and reopens
        /// it. On success the caller receives the open connection and owns it; on any failure the
        /// connection is closed before the exception leaves.
        /// </summary>
        private static OSGeo.FDO.Connections.IConnection CreateOracleDataStore(
            Service service, String name, String desc, String passwd, String ltMode, 
            string tablespace)
        {
            OSGeo.FDO.IConnectionManager manager = FeatureAccessManager.GetConnectionManager();
            // The connection manager is asked for a connection by provider name; the properties
            // set next must be in place before Open is called.
            OSGeo.FDO.Connections.IConnection conn = manager.CreateConnection("Autodesk.Oracle.3.0");
            OSGeo.FDO.Connections.IConnectionPropertyDictionary connProperties = conn.ConnectionInfo.ConnectionProperties;
            // Username, password and service name come from the visited service, not from args, so
            // the data store is created with the service's account.
            connProperties.SetProperty("Username", service.Username);
            connProperties.SetProperty("Password", service.Password);
            connProperties.SetProperty("Service", service.ServiceName);
            // The finally block checks this flag, which is set only after the second Open, so any
            // earlier throw closes the connection.
            bool created = false;
            try
            {
                // Only the Open state leads to creation; Busy becomes a warning and Closed or any
                // other state becomes an error.
                OSGeo.FDO.Connections.ConnectionState infConnection = conn.Open();
                switch (infConnection)
                {
                    case OSGeo.FDO.Connections.ConnectionState.ConnectionState_Busy:
                        throw new WarningException("Connection busy");
                    case OSGeo.FDO.Connections.ConnectionState.ConnectionState_Closed:
                        throw new ErrorException("Connection closed");
                    case OSGeo.FDO.Connections.ConnectionState.ConnectionState_Open:
                        OSGeo.FDO.Commands.DataStore.ICreateDataStore createDS =
                            (OSGeo.FDO.Commands.DataStore.ICreateDataStore)conn.CreateCommand(OSGeo.FDO.Commands.CommandType.CommandType_CreateDataStore);
                        OSGeo.FDO.Commands.DataStore.IDataStorePropertyDictionary DSproperties =
                            createDS.DataStoreProperties;
                        // These keys name the data store properties for the command; the password
                        // here is the one passed for the new store, which can differ from the
                        // service account password.
                        DSproperties.SetProperty("DataStore", name);
                        DSproperties.SetProperty("Password", passwd);
                        DSproperties.SetProperty("Description", desc);
                        DSproperties.SetProperty("LtMode", ltMode);
                        DSproperties.SetProperty("TableSpace", tablespace);
                        //create the data store
                        createDS.Execute();
                        // Setting DataStore on the connection properties before reopening makes
                        // the connection use the store just created; the second Open's returned
                        // state is not checked.
                        connProperties.SetProperty("DataStore", name);
                        //re-open the datastore
                        conn.Open();
                        created = true;
                        return conn;
                    default:
                        throw new ErrorException("Unexpected exception");
                }
            }
            catch (OSGeo.FDO.Common.Exception e)
            {
                // FDO exceptions are rethrown as ErrorException carrying only the message, so
                // callers handle one exception type.
                throw new ErrorException(e.Message);
            }
            finally
            {
                // When the method returns the connection, created is true and the connection stays
                // open for the DataStore wrapper to use.
                if (!created)
                    conn.Close();
            }
        }

        /// <summary>
        /// Visit a schema file home object which is used to create a new schema file.
        /// </summary>
        /// <param name="home">The schema file home object.</param>
        /// <param name="mode">Operator mode</param>
        /// <param name="args">optional path of the file and a save-copy flag</param>
        /// <returns>True as the object is visited.</returns>
        public bool VisitSchemaFileHome(SchemaFileHome home, OperatorMode mode, params object[] args)
        {
            String name;
            String path;
            switch (mode)
            {
                case OperatorMode.EXECUTE_FOREGROUND:
                    // With no args, the name comes from the home's default; for example, a
                    // NewDefaultName of "Schema1" gives "Schema1.xml" and a null path.
                    if (0 == args.Length)
                    {
                        name = home.NewDefaultName + ".xml";
                        path = null;
                    }
                    else
                    {
                        // With args, args[0] must be a path string and args[1] must be present and
                        // boxed as a bool, otherwise the casts or the indexing throw.
                        path = (String)args[0];
                        bool toSaveCopy = (bool)args[1];
                        // Only the file name part becomes the display name; for example, the path
                        // "C:\\maps\\roads.xml" gives "roads.xml".
                        name = System.IO.Path.GetFileName(path);
                    }
                    // The same name is passed for both name arguments; the new file is kept for
                    // undo and redo.
                    this.newFile = new SchemaFile(home, name, name, path, false);
                    GMErrorHandler.Instance().ConsoleWriteLine("Creating a new schema file");
                    break;
                // No EXECUTE_BACKGROUND case exists here, so background execution creates nothing
                // and only sets the target from newFile.
                case OperatorMode.UNDO_FOREGROUND:
                    this.newFile.Detach();
                    GMErrorHandler.Instance().ConsoleWriteLine("Detaching an existent schema file");
                    break;
                case OperatorMode.REDO_FOREGROUND:
                    this.newFile.Attach(home);
                    GMErrorHandler.Instance().ConsoleWriteLine("Attaching an existent schema file");
                    break;
            }
            // The target is assigned in every mode, so after undo it still refers to the detached
            // file.
            this.target = newFile;
            return true;
        }

        #endregion
    }

}
