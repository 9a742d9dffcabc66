/*
 * Handles the XMI import action on tree nodes. For a data store, EXECUTE asks the user for an .xmi
 * file and runs an "importxmi" command on the store's item, passing that path and a tracking
 * object. It then reports the outcome. If the tracking error says multiple schemas are not
 * allowed, it shows a localized message. Otherwise it refreshes the tree and, if the import left
 * messages, shows a warning dialog. Other node kinds show the Welcome page on EXECUTE, schema
 * files throw in every mode, and any other mode returns false.
 */
using System;
using System.Text;
using System.Windows.Forms;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    internal class ImportXMIActionVisitor : IActionVisitor
    {
        private SchemaEditorForm _form = null;
        /// <summary>
        /// Set by DefaultVisit to the Welcome control before it is handed to the form.
        /// </summary>
        private BaseControl dialog = null;

        public ImportXMIActionVisitor(SchemaEditorForm form)
        {
            _form = form;
        }

        /// <summary>
        /// Fallback for node kinds that cannot take an import: EXECUTE shows the Welcome page and
        /// returns true, and every other mode returns false without touching the form.
        /// </summary>
        private bool DefaultVisit(ItemTreeNode node, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                {
                    dialog = new Welcome(_form);
                    _form.DisplayDialog(ref dialog);
                    return true;
                }
                default:
                {
                    return false;
                }
            }
        }

        public bool VisitDataStore(DataStoreNode store, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                    string fileToSelect = null;
                    //open file dialog box
                    OpenFileDialog dlg = new OpenFileDialog();
                    // Only .xmi files are offered; the chosen path goes to the command as given.
                    dlg.Filter = "XMI files (*.xmi)|*.xmi";
                    DialogResult result = dlg.ShowDialog();

                    // Any result other than OK, such as cancelling the dialog, skips the import
                    // and returns false.
                    if (result == DialogResult.OK)
                    {
                        // The path is copied out before the dialog is disposed, so nothing after
                        // this point uses the dialog.
                        fileToSelect = dlg.FileName;
                        dlg.Dispose();
                        // Collects the error code and messages that the import records; they are
                        // read back once the command returns.
                        ImportSchemasTracking importSchemasTracking = new ImportSchemasTracking();
                        Command cmd = CommandFactory.CreateCommand(_form.Gws, store.SourceItem, "importxmi");
                        bool ret = false;
                        // ret is the command's own success result and is what this method returns
                        // on every path after the import.
                        ret = cmd.Execute(true, fileToSelect, importSchemasTracking);
                        // The action is ended whatever ret is, before any result is shown to the
                        // user.
                        ActionManager.GetActionManager.EndAction();
                        // This error code returns early, so the tree is not refreshed and no
                        // warning list is shown.
                        if (ImportSchemasErrorCode.eNoAllowMultipleSchemas == importSchemasTracking.ErrorCode)
                        {
                            MessageBox.Show(LocalizedStrings.GetString("ImportSchemas.NoAllowMultipleSchemas"));
                            return ret;
                        }
                        // The tree is refreshed even when ret is false, as long as the
                        // multiple-schemas error was not set.
                        _form.updateTreeView(store, store.SourceItem, false);
                        // Messages appear in a modal form that is disposed after it closes; an
                        // empty list shows nothing.
                        if (importSchemasTracking.Messages.Count > 0)
                        {
                            ImportSchemasWarningForm importSchemasWarningForm = new ImportSchemasWarningForm(importSchemasTracking.Messages);
                            importSchemasWarningForm.ShowDialog();
                            importSchemasWarningForm.Dispose();
                        }
                        return ret;
                    }
                    else
                    {
                        dlg.Dispose();
                        return false;
                    }
                default:
                    return false;
            }
        }


        public bool VisitFeatureClass(FeatureClassNode feature, ActionMode mode, params object[] args)
        {
            return DefaultVisit(feature, mode, args);
        }


        public bool VisitFileBasedProvider(FileBasedProviderNode provider, ActionMode mode, params object[] args)
        {
            return DefaultVisit(provider, mode, args);
        }


        public bool VisitProperty(PropertyNode property, ActionMode mode, params object[] args)
        {
            return DefaultVisit(property, mode, args);
        }


        public bool VisitRDBMSProvider(RDBMSProviderNode provider, ActionMode mode, params object[] args)
        {
            return DefaultVisit(provider, mode, args);
        }


        public bool VisitSchema(SchemaNode schema, ActionMode mode, params object[] args)
        {
            return DefaultVisit(schema, mode, args);
        }


        public bool VisitSchemaFile(SchemaFileNode file, ActionMode mode, params object[] args)
        {
            // Schema files are rejected in every mode with a localized ApplicationException
            // instead of a false result.
            throw new System.ApplicationException(LocalizedStrings.GetString("ErrorMsg.NotSupport"));
        }


        public bool VisitService(ServiceNode service, ActionMode mode, params object[] args)
        {
            return DefaultVisit(service, mode, args);
        }


        public bool VisitSchemaFileHome(SchemaFileHomeNode home, ActionMode mode, params object[] args)
        {
            return DefaultVisit(home, mode, args);
        }
    }
}
