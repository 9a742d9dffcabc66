/*
 * Applies property-grid edits to schema items and supports undo and redo through the operator
 * mode. In foreground execution, a feature class or property is snapshotted into a field before
 * VisitorHelper applies the edit arguments. Undo copies that snapshot back, redo only logs and
 * marks the item modified, and background execution clears the modified state. Every visit records
 * the visited item as target. Undo of a feature class or property depends on an earlier foreground
 * execution on this visitor or its clone having saved the snapshot. Schema and data-store edits
 * take no snapshot, so their undo only logs.
 */
namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class EditVisitor : BaseVisitor, IVisitor
    {
        #region IVisitor members

        /// <summary>
        /// The copy shares the saved old-state references and target rather than cloning them.
        /// oldClass is copied as well, so undoing a feature-class edit on the clone restores the
        /// saved class.
        /// </summary>
        public IVisitor Clone()
        {
            EditVisitor result = new EditVisitor();
            result.target = Target;
            result.oldSchema = oldSchema;
            result.oldDataStore = oldDataStore;
            result.oldProperty = oldProperty;
            result.oldClass = oldClass;
            result.oldService = oldService;
            result.oldFile = oldFile;

            return result;
        }

        /// <summary>
        /// Always returns true. Undo and redo here only write console messages and change nothing
        /// on the store.
        /// </summary>
        public bool VisitDataStore(DataStore store,
            OperatorMode mode, params object[] args)
        {
            switch (mode)
            {
                case OperatorMode.EXECUTE_FOREGROUND:
                    // The helper's return value replaces the local, so target refers to whatever
                    // object the edit returns.
                    store = VisitorHelper.EditDataStore(store, args, false);
                    GMErrorHandler.Instance().ConsoleWriteLine("Edit data store");
                    break;
                case OperatorMode.EXECUTE_BACKGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("EditVisitor.BackgroundExe"));
                    break;
                case OperatorMode.UNDO_FOREGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine("Detaching an existent schema");
                    break;
                case OperatorMode.REDO_FOREGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine("Attaching an existent schema");
                    break;
            }
            // The target is set after the switch, so modes with no case still record the store.
            target = store;

            return true;
        }

        public bool VisitFeatureClass(FeatureClass feature,
            OperatorMode mode, params object[] args)
        {
            switch (mode)
            {
                case OperatorMode.EXECUTE_FOREGROUND:
                    // The snapshot must be taken before the edit so that undo can restore the
                    // pre-edit class.
                    oldClass = feature.Clone(false);
                    feature = VisitorHelper.EditFeatureClass(feature, args, false);
                    feature.IsModified = true; 
                    break;
                case OperatorMode.EXECUTE_BACKGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("EditVisitor.BackgroundExe"));
                    // Background mode sets IsModified to false, while every foreground mode sets
                    // it to true.
                    feature.IsModified = false;
                    break;
                case OperatorMode.UNDO_FOREGROUND:
                    // Restores the class in place from the snapshot, so references held elsewhere
                    // stay valid.
                    feature.CopyFrom(oldClass);
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("Visitor.DetachProperty"));
                    feature.IsModified = true; 
                    break;

                // Redo does not reapply the edit arguments. It leaves the class as it is and only
                // marks it modified.
                case OperatorMode.REDO_FOREGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("Visitor.AttachProperty"));
                    feature.IsModified = true;
                    break;
            }
            target = feature;
            return true;
        }

        /// <summary>
        /// Edits to file-based providers, schema files and the schema-file home are accepted
        /// without any change.
        /// </summary>
        public bool VisitFileBasedProvider(FileBasedProvider provider,
            OperatorMode mode, params object[] args)
        {
            return true;
        }

        public bool VisitProperty(Property property,
            OperatorMode mode, params object[] args)
        {
            switch (mode)
            {
                case OperatorMode.EXECUTE_FOREGROUND:
                    // The pre-edit copy is what UNDO_FOREGROUND copies back into the same property
                    // object.
                    oldProperty = property.Clone();
                    property = VisitorHelper.EditProperty(property, args, false);
                    property.IsModified = true;
                    break;
                case OperatorMode.EXECUTE_BACKGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("VisitProperty.BackGround"));
                    property.IsModified = false;
                    break;
                case OperatorMode.UNDO_FOREGROUND:
                    // Copies the saved state back in place rather than replacing the object.
                    property.CopyFrom(oldProperty);
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("VisitProperty.Undo"));
                    property.IsModified = true; 
                    break;
                case OperatorMode.REDO_FOREGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("VisitProperty.Redo"));
                    property.IsModified = true; 
                    break;

            }
            target = property;
            return true;
        }

        public bool VisitRDBMSProvider(RDBMSProvider provider,
            OperatorMode mode, params object[] args)
        {
            // provider is immutable
            return true;
        }

        public bool VisitSchema(Schema schema, 
            OperatorMode mode, params object[] args)
        {
            switch (mode)
            {
                case OperatorMode.EXECUTE_FOREGROUND:
                    // No snapshot is taken for schemas, so undo and redo below only log and mark
                    // the schema modified.
                    schema = VisitorHelper.EditSchema(schema, args, false);
                    schema.IsModified = true; 
                    break;
                case OperatorMode.EXECUTE_BACKGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("EditVisitor.BackgroundExe"));
                    // Background mode clears the modified state through SetCascadModified, not the
                    // IsModified setter used by the other visits.
                    schema.SetCascadModified(false);
                    break;
                case OperatorMode.UNDO_FOREGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("VisitSchema.Undo"));
                    schema.IsModified = true; 
                    break;
                case OperatorMode.REDO_FOREGROUND:
                    GMErrorHandler.Instance().ConsoleWriteLine(LocalizedStrings.GetString("VisitSchema.Redo"));
                    schema.IsModified = true; 
                    break;
            }
            target = schema;
            return true;
        }
        
        public bool VisitSchemaFile(SchemaFile file,
            OperatorMode mode, params object[] args)
        {
            return true;
        }

        public bool VisitService(Service service,
            OperatorMode mode, params object[] args)
        {
            // feature service is immutable
            return true;
        }

        public bool VisitSchemaFileHome(SchemaFileHome home,
            OperatorMode mode, params object[] args)
        {
            return true;
        }
        #endregion
        #region members
        private Schema oldSchema;
        private DataStore oldDataStore;
        /// <summary>
        /// Pre-edit copy of the last edited feature class, written on foreground execute and read
        /// on undo.
        /// </summary>
        private FeatureClass oldClass;
        /// <summary>
        /// Pre-edit copy of the last edited property, written on foreground execute and read on
        /// undo.
        /// </summary>
        private Property oldProperty;
        private Service oldService;
        private SchemaFile oldFile;
        #endregion
    }
}
