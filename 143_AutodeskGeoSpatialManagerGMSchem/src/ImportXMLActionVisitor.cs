/*
 * Handles the XML import action on tree nodes. For a data store, EXECUTE asks the user for an .xml
 * file and runs an "importxml" command on the store's item, passing that path and a tracking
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
    internal class ImportXMLActionVisitor : IActionVisitor
    {
        private SchemaEditorForm _form = null;
        /// <summary>
        /// Set by DefaultVisit to the Welcome control before it is handed to the form.
        /// </summary>
        private BaseControl dialog = null;

        public ImportXMLActionVisitor(SchemaEditorForm form)
        {
            _form = form;

        }

        /// <summary>
        /// Fallback for node kinds that cannot take an import: EXECUTE shows the Welcome page and
        /// returns true, and every other mode returns false.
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
                    // Only .xml files are offered; the chosen path is passed to the command
                    // unchanged.
                    dlg.Filter = "XML files (*.xml)|*.xml";
                    DialogResult result = dlg.ShowDialog();

                    // Cancelling or closing the file dialog skips the import and returns false.
                    if (result == DialogResult.OK)
                    {
                        // The file name is read before the dialog is disposed, since the dialog is
                        // not used again.
                        fileToSelect = dlg.FileName;
                        dlg.Dispose();
                        // Receives the error code and messages from the import; both are inspected
                        // after the command returns.
                        ImportSchemasTracking importSchemasTracking = new ImportSchemasTracking();
                        Command cmd = CommandFactory.CreateCommand(_form.Gws, store.SourceItem, "importxml");
                        bool ret = false;
                        // ret is the command's success result and is returned on every path after
                        // the import, including the early error return.
                        ret = cmd.Execute(true, fileToSelect, importSchemasTracking);
                        // The action is ended regardless of ret, before any message or refresh.
                        ActionManager.GetActionManager.EndAction();
                        // The multiple-schemas error returns early, so neither the tree refresh
                        // nor the warning list happens.
                        if (ImportSchemasErrorCode.eNoAllowMultipleSchemas == importSchemasTracking.ErrorCode)
                        {
                            MessageBox.Show(LocalizedStrings.GetString("ImportSchemas.NoAllowMultipleSchemas"));
                            return ret;
                        }
                        // The refresh runs even if ret is false, provided the multiple-schemas
                        // error code was not set.
                        _form.updateTreeView(store, store.SourceItem, false);
                        if (importSchemasTracking.Messages.Count > 0)
                        {
                            // The using block disposes the modal warning form once it closes, even
                            // if ShowDialog throws.
                            using (ImportSchemasWarningForm importSchemasWarningForm = new ImportSchemasWarningForm(importSchemasTracking.Messages))
                            {
                                importSchemasWarningForm.ShowDialog();
                            }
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
            // Schema files are rejected in every mode with a localized ApplicationException rather
            // than a false result.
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
