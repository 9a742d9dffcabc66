/*
 * Visitor for the import-schema action on tree nodes. Only a data store node performs an import:
 * it asks the user for a schema file and picks an import command from the file extension. It then
 * runs the command against the store, ends the action, refreshes the tree and shows any warnings
 * gathered during import. Schema file nodes throw. The remaining node types show the Welcome panel
 * on EXECUTE and return false for any other mode.
 */
using System;
using System.Text;
using System.Windows.Forms;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    class ImportSchemaActionVisitor : IActionVisitor
    {
        SchemaEditorForm _form = null;
        /// <summary>
        /// Last panel shown by DefaultVisit. It is passed by ref, so DisplayDialog may replace it.
        /// </summary>
        BaseControl dialog = null;
        public ImportSchemaActionVisitor(SchemaEditorForm form)
        {
            _form = form;
        }

        /// <summary>
        /// Fallback for nodes that cannot take an import. On EXECUTE it shows the Welcome panel in
        /// the main form and reports success.
        /// </summary>
        private bool DefaultVisit(ItemTreeNode node, ActionMode mode, params object[] args)
        {
            switch(mode)
            {
                case ActionMode.EXECUTE:
                    dialog = new Welcome( _form);
                    _form.DisplayDialog(ref dialog);
                    return true;
                default:
                    return false;
            }
        }

        #region IActionVisitor Members

        public bool VisitDataStore(DataStoreNode store, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                    string filePath = null;
                    // This local OpenFileDialog hides the dialog field inside this method.
                    OpenFileDialog dialog = new OpenFileDialog();
                    dialog.Filter = "Schema file (*.xsd,*.xml)|*.xsd;*.xml|XMI files (*.xmi)|*.xmi|All files (*.*)|*.*";
                    
                    DialogResult result = dialog.ShowDialog();
                    // The file dialog is disposed on both branches: right after the file name is
                    // read, or when the user cancels.
                    if (result == DialogResult.OK)
                    {
                        filePath = dialog.FileName;
                        dialog.Dispose();
                        string action = null;
                        // The extension match ignores case, so "Roads.XSD" lowers to "roads.xsd"
                        // and selects importxml. The All files filter lets other extensions
                        // through, and those are refused below.
                        if (filePath.ToLower().EndsWith(".xsd") || filePath.ToLower().EndsWith(".xml"))
                        {
                            action = "importxml";
                        }
                        else if (filePath.ToLower().EndsWith(".xmi"))
                        {
                            action = "importxmi";
                        }
                        else
                        {
                            MessageBox.Show(String.Format(LocalizedStrings.GetString("ImportSchemas.UnSupportedFileType"), filePath)
                                , LocalizedStrings.GetString("ErrorHandler.ErrorTitle"),
                                MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            return false;
                        }
                        ImportSchemasTracking tracking = new ImportSchemasTracking();
                        // The command is built for the main form's Gws and the store's own item,
                        // keyed by the action string chosen above.
                        Command cmd = CommandFactory.CreateCommand( _form.Gws, store.SourceItem, action );
                        bool bResult = false;
                        bResult = cmd.Execute(true, filePath, tracking);
                        // The action is ended right after execution whatever its result, before
                        // the error code is checked.
                        ActionManager.GetActionManager.EndAction();
                        // A multiple-schema refusal returns early, so the tree is not refreshed
                        // and the store is not marked modified.
                        if (ImportSchemasErrorCode.eNoAllowMultipleSchemas == tracking.ErrorCode)
                        {
                            MessageBox.Show(LocalizedStrings.GetString("ImportSchemas.NoAllowMultipleSchemas"));
                            return bResult;
                        }
                        _form.updateTreeView(store, store.SourceItem, false);
                        store.Item.IsModified = true;
                        // Warnings gathered in tracking are shown in a modal form that is disposed
                        // once it closes.
                        if (tracking.Messages.Count > 0)
                        {
                            using (ImportSchemasWarningForm warningForm = new ImportSchemasWarningForm(tracking.Messages))
                                warningForm.ShowDialog();
                        }
                        return bResult;
                    }
                    else
                    {
                        dialog.Dispose();
                        return false;
                    }
            }


            // Modes other than EXECUTE do nothing for a data store.
            return false;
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
            return DefaultVisit(schema, mode, args); ;
        }

        public bool VisitSchemaFile(SchemaFileNode file, ActionMode mode, params object[] args)
        {
            // Schema file nodes cannot take an import, and the exception reaches whoever called
            // Accept.
            throw new ApplicationException(LocalizedStrings.GetString("ErrorMsg.NotSupport"));
        }

        public bool VisitService(ServiceNode service, ActionMode mode, params object[] args)
        {
            return DefaultVisit(service, mode, args);
        }

        public bool VisitSchemaFileHome(SchemaFileHomeNode home, ActionMode mode, params object[] args)
        {
            return DefaultVisit(home, mode, args);
        }

        #endregion
    }
}
