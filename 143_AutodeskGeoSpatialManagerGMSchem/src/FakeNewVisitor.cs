/*
 * A visitor that creates a new child under whatever item it visits and can undo and redo that
 * creation. In EXECUTE_FOREGROUND, each parent type builds its own kind of child, mostly through
 * VisitorHelper, and keeps it in a field. UNDO_FOREGROUND detaches that same object, and
 * REDO_FOREGROUND attaches it back to the visited parent. After each visit, target is set to the
 * created object. For most types EXECUTE_BACKGROUND only writes a console line. Visiting a
 * property creates nothing and returns false.
 */
using System.Text;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor {
    public class FakeNewVisitor : BaseVisitor, IVisitor{
        /// <summary>
        /// Each field holds the last object created for one kind of child and is reused by undo and
        /// redo. Undo or redo therefore needs an earlier execute on the same visitor or on a Clone
        /// of it. newSchema comes from a data store or a schema file, newDataStore from a
        /// file-based provider or a service, newClass from a schema, newProperty from a feature
        /// class, newService from an RDBMS provider, and newFile from a schema file home.
        /// </summary>
        private Schema newSchema;
        private DataStore newDataStore;
        private FeatureClass newClass;
        private Property newProperty;
        private Service newService;
        private SchemaFile newFile;

        /// <summary>
        /// Copies target and every created object by reference, so a clone can undo or redo the
        /// same creation as the original.
        /// </summary>
        public IVisitor Clone() {
            FakeNewVisitor copy = new FakeNewVisitor();
            copy.target = this.target;
            copy.newSchema = this.newSchema;
            copy.newDataStore = this.newDataStore;
            copy.newClass = this.newClass;
            copy.newProperty = this.newProperty;
            copy.newService = this.newService;
            copy.newFile = this.newFile;
            return copy;
        }

        public bool VisitDataStore(DataStore store, OperatorMode mode, params object[] args) {
            bool retVal = true;
            switch (mode) {
                case OperatorMode.EXECUTE_FOREGROUND:
                    newSchema = VisitorHelper.CreateSchema(store, args);
                    // With null or empty args this returns true. With any args the schema is still
                    // created and set as target, but the visit returns false. In the other modes
                    // the return value stays true.
                    retVal = (args == null || args.Length == 0); //Schema created from service connect dialog
                    GMErrorHandler.Instance().ConsoleWriteLine("Creating a new schema");
                    break;
                case OperatorMode.EXECUTE_BACKGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("EditVisitor.BackgroundExe"));
                    break;
                case OperatorMode.UNDO_FOREGROUND:
                    newSchema.Detach();
                    GMErrorHandler.Instance().ConsoleWriteLine("Detaching an existent schema");
                    break;
                case OperatorMode.REDO_FOREGROUND:
                    newSchema.Attach(store);
                    GMErrorHandler.Instance().ConsoleWriteLine("Attaching an existent schema");
                    break;
            }
            // target is set in every mode, including background. There it is the schema from the
            // last execute, or null if no execute has run.
            target = newSchema;
            return retVal;
        }

        public bool VisitFeatureClass(FeatureClass feature, OperatorMode mode, params object[] args) {
            switch (mode) {
                case OperatorMode.EXECUTE_FOREGROUND:
                    // A feature class gets a new property as its child.
                    newProperty = VisitorHelper.CreateProperty(feature, args);
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("VisitClass.Foreground"));
                    break;
                case OperatorMode.EXECUTE_BACKGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("EditVisitor.BackgroundExe"));
                    break;
                case OperatorMode.UNDO_FOREGROUND:
                    newProperty.Detach();
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("Visitor.DetachProperty"));
                    break;
                case OperatorMode.REDO_FOREGROUND:
                    newProperty.Attach(feature);
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("Visitor.AttachProperty"));
                    break;
            }
            target = newProperty;
            return true;
        }

        public bool VisitFileBasedProvider(FileBasedProvider provider, OperatorMode mode, params object[] args) {
            switch (mode) {
                case OperatorMode.EXECUTE_FOREGROUND:
                    // A file-based provider gets a data store directly, while an RDBMS provider
                    // gets a service.
                    newDataStore = VisitorHelper.CreateDataStore(provider, args);
                    GMErrorHandler.Instance().ConsoleWriteLine("Creating a new file based data store");
                    break;
                case OperatorMode.EXECUTE_BACKGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("EditVisitor.BackgroundExe"));
                    break;
                case OperatorMode.UNDO_FOREGROUND:
                    newDataStore.Detach();
                    GMErrorHandler.Instance().ConsoleWriteLine("Detaching an existent file based data store");
                    break;
                case OperatorMode.REDO_FOREGROUND:
                    newDataStore.Attach(provider);
                    GMErrorHandler.Instance().ConsoleWriteLine("Attaching an existent file based data store");
                    break;
            }
            target = newDataStore;
            return true;
        }

        public bool VisitProperty(Property property, OperatorMode mode, params object[] args) {
             switch (mode) {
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
            }
            // Properties take no child: every mode clears target and returns false.
            target = null;
            return false;
        }

        public bool VisitRDBMSProvider(RDBMSProvider provider, OperatorMode mode, params object[] args) {
            switch (mode) {
                case OperatorMode.EXECUTE_FOREGROUND:
                    // The child of an RDBMS provider is a service.
                    newService = VisitorHelper.CreateService(provider, args);
                    GMErrorHandler.Instance().ConsoleWriteLine("Creating a new service");
                    break;
                case OperatorMode.EXECUTE_BACKGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("EditVisitor.BackgroundExe"));
                    break;
                case OperatorMode.UNDO_FOREGROUND:
                    newService.Detach();
                    GMErrorHandler.Instance().ConsoleWriteLine("Detaching an existent service");
                    break;
                case OperatorMode.REDO_FOREGROUND:
                    newService.Attach(provider);
                    GMErrorHandler.Instance().ConsoleWriteLine("Attaching an existent service");
                    break;
            }
            target = newService;
            return true;
        }

        public bool VisitSchema(Schema schema, OperatorMode mode, params object[] args) {
            switch (mode) {
                case OperatorMode.EXECUTE_FOREGROUND:
                    // The child of a schema is a feature class.
                    newClass = VisitorHelper.CreateFeatureClass(schema, args);
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("VisitSchema.ExecForeground"));
                    break;
                case OperatorMode.EXECUTE_BACKGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("EditVisitor.BackgroundExe"));
                    break;
                case OperatorMode.UNDO_FOREGROUND:
                    newClass.Detach();
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("VisitSchema.Undo"));
                    break;
                case OperatorMode.REDO_FOREGROUND:
                    newClass.Attach(schema);
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("VisitSchema.Redo"));
                    break;
            }
            target = newClass;
            return true;
        }

        public bool VisitSchemaFile(SchemaFile file, OperatorMode mode, params object[] args) {
            switch (mode) {
                case OperatorMode.EXECUTE_FOREGROUND:
                    // Shares the newSchema field with VisitDataStore, so whichever of the two ran
                    // last decides what undo detaches and redo attaches.
                    newSchema = VisitorHelper.CreateSchema(file, args);
                    GMErrorHandler.Instance().ConsoleWriteLine("Creating a new shcema under a schema file");
                    break;
                case OperatorMode.EXECUTE_BACKGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("EditVisitor.BackgroundExe"));
                    break;
                case OperatorMode.UNDO_FOREGROUND:
                    newSchema.Detach();
                    GMErrorHandler.Instance().ConsoleWriteLine("Detaching an existent schema under a schema file");
                    break;
                case OperatorMode.REDO_FOREGROUND:
                    newSchema.Attach(file);
                    GMErrorHandler.Instance().ConsoleWriteLine("Attaching an existent shcema under a schema file");
                    break;
            }
            target = newSchema;
            return true;
        }

        public bool VisitService(Service service, OperatorMode mode, params object[] args) {
            switch (mode) {
                case OperatorMode.EXECUTE_FOREGROUND:
                    // Shares newDataStore with VisitFileBasedProvider, so undo and redo act on the
                    // most recently created data store.
                    newDataStore = VisitorHelper.CreateDataStore(service, args);
                    GMErrorHandler.Instance().ConsoleWriteLine("Creating a new data store under a service");
                    break;
                case OperatorMode.EXECUTE_BACKGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("EditVisitor.BackgroundExe"));
                    break;
                case OperatorMode.UNDO_FOREGROUND:
                    newDataStore.Detach();
                    GMErrorHandler.Instance().ConsoleWriteLine("Detaching an existent data store under a service");
                    break;
                case OperatorMode.REDO_FOREGROUND:
                    newDataStore.Attach(service);
                    GMErrorHandler.Instance().ConsoleWriteLine("Attaching an existent data store under a service");
                    break;
            }
            target = newDataStore;
            return true;
        }

        public bool VisitSchemaFileHome(SchemaFileHome home, OperatorMode mode, params object[] args) {
            string fileName;
            string fileLocation;
            switch (mode) {
                case OperatorMode.EXECUTE_FOREGROUND:
                    // With no args the file gets a default name, home.NewDefaultName plus .xml,
                    // and no location. Otherwise args[0] is a path and its file-name part names
                    // the file; for example, schemas/roads.xml gives roads.xml.
                    if (args.Length == 0) {
                        //request to create a new physical schema file with the default name
                        fileName = home.NewDefaultName + ".xml";
                        fileLocation = null;
                    } else {
                        fileLocation = ((string)args[0]);
                        fileName = System.IO.Path.GetFileName(fileLocation);
                    }
                    
                    // The file name is used as both the second and the third constructor argument.
                    newFile = new SchemaFile(home, fileName, fileName, fileLocation, false);
                    GMErrorHandler.Instance().ConsoleWriteLine("Creating a new schema file");
                    break;
                // There is no EXECUTE_BACKGROUND case here, so that mode only sets target.
                case OperatorMode.UNDO_FOREGROUND:
                    newFile.Detach();
                    GMErrorHandler.Instance().ConsoleWriteLine("Detaching an existent schema file");
                    break;
                case OperatorMode.REDO_FOREGROUND:
                    newFile.Attach(home);
                    GMErrorHandler.Instance().ConsoleWriteLine("Attaching an existent schema file");
                    break;
            }
            target = newFile;
            return true;
        }
    }
}
