/*
 * Handles the export-to-XML action. For a data store node it asks the user for an output .xml path
 * and runs an "exportxml" command on the node's SourceItem with that path, then ends the action
 * and refreshes the node. Schema files throw, and every other node type falls back to showing the
 * Welcome dialog.
 */
using System;
using System.Windows.Forms;
using OSGeo.FDO.Connections;
using System.Data;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    class ExportXMLActionVisitor : IActionVisitor
    {
        SchemaEditorForm _form; // this variable is used to call back some functions implemented in the form
        /// <summary>
        /// Holds the most recently shown dialog; it is passed by reference to DisplayDialog, which
        /// may replace it.
        /// </summary>
        BaseControl dialog; // the dialog being displayed;

        public ExportXMLActionVisitor(SchemaEditorForm form)
        {
            _form = form;
        }

        /// <summary>
        /// In EXECUTE mode this shows a new Welcome dialog through the form and returns true; any
        /// other mode returns false without showing anything.
        /// </summary>
        private bool
            DefaultVisit(ItemTreeNode node, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                    {
                        dialog = new Welcome(_form);
                        _form.DisplayDialog(ref dialog);
                        return true;
                    }
            }

            return false;
        }

        #region IActionVisitor Members

        public bool VisitDataStore(DataStoreNode store, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:

                    String xmlFileName = null;
                    SaveFileDialog saveDialog = new SaveFileDialog();
                    // The filter lists only .xml files, and the chosen path becomes the command's
                    // only argument.
                    saveDialog.Filter = "XML files (*.xml)|*.xml";
                    System.Windows.Forms.DialogResult result = saveDialog.ShowDialog();
                    if (result == System.Windows.Forms.DialogResult.OK)
                    {
                        xmlFileName = saveDialog.FileName;

                        Command command = CommandFactory.CreateCommand(_form.Gws, store.SourceItem, "exportxml");

                        bool ret = false;

                        ret = command.Execute(true, xmlFileName);
                        
                        // The action is ended and the node refreshed whether or not the export
                        // succeeded; only the returned value tells the caller the outcome.
                        ActionManager.GetActionManager.EndAction();
                        _form.updateTreeView(store, store.SourceItem, false);
                        return ret;
                    }
                    // Cancelling returns false without creating a command or calling EndAction.
                    return false;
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
            // Schema files are rejected with an ApplicationException that carries the localized
            // not-supported message.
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

        #endregion
    }

}
