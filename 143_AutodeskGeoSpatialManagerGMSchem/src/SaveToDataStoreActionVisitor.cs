/*
 * Handles the save-to-data-store action. For a schema node it runs in two phases on the same
 * visitor instance. EXECUTE gets the form's data stores, warns and returns false if there are
 * none, and otherwise opens a SchemaSaveAsDataStore dialog with the rollback and commit handlers
 * passed in args. COMMIT ends the action, closes the dialog and attaches a fresh deep copy of the
 * schema to each chosen data store. CANCEL only closes the dialog. Every other node type shows the
 * Welcome page.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class SaveToDataStoreActionVisitor:IActionVisitor
    {
        private SchemaEditorForm _form;
        /// <summary>
        /// The open dialog is kept so that a later COMMIT or CANCEL call can remove it.
        /// DefaultVisit also overwrites it with the Welcome control.
        /// </summary>
        private BaseControl dialog;
        /// <summary>
        /// Shows the Welcome control in EXECUTE mode and returns true. Any other mode returns
        /// false.
        /// </summary>
        private bool DefaultVisit(ItemTreeNode node, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE: 
                    dialog = new Welcome(this._form);
                    _form.DisplayDialog(ref dialog);
                    return true;
            }
            return false;
        }
        public SaveToDataStoreActionVisitor(SchemaEditorForm form)
        {
            this._form = form;
        }
        #region IActionVisitor 成员

        public bool VisitDataStore(DataStoreNode store, ActionMode mode, params object[] args)
        {
            return DefaultVisit(store, mode, args);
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
            switch (mode)
            {
                case ActionMode.EXECUTE:
                    {
                        List<DataStore> dsList = _form.getDataStoreList();
                        if (dsList.Count == 0)
                        {
                            GMErrorHandler.Instance().HandleWarning(this, 
                                LocalizedStrings.GetString("Save2DSAction.NoDataStore"));
                            return false;
                        }
                        else
                        {
                            // Requires args[0] to be a RollbackHandler and args[1] a
                            // CommitHandler. A shorter array throws IndexOutOfRangeException, and
                            // other types throw InvalidCastException.
                            dialog = new SchemaSaveAsDataStore(this._form,
                                schema.SourceItem,
                                (Action.RollbackHandler)args[0],
                                (Action.CommitHandler)args[1],
                                dsList);
                            this._form.DisplayDialog(ref dialog);
                            return true;
                        }
                       
                    }
                case ActionMode.COMMIT:
                    // The action is ended and the dialog removed before args is checked, so this
                    // happens even when no data store was chosen.
                    ActionManager.GetActionManager.EndAction();
                    _form.RemoveUserControl(dialog, false);

                    // Here args holds the key paths of the selected data stores. An empty array
                    // means nothing is saved and false is returned.
                    if (args.Length == 0)
                    {
                        return false;
                    }
                    else
                    {
                        // Each argument is cast to string, so a non-string argument throws
                        // InvalidCastException.
                        foreach (string keypath in args)
                        {
                            // A new deep copy is made for each data store. With two key paths, two
                            // separate schema objects are attached, and neither is the source
                            // schema.
                            Schema newSchema = schema.SourceItem.Clone(true);
                            ItemTreeNode dataStoreNode = this._form.getNodeFromKeyPath(keypath);
                            newSchema.Attach(dataStoreNode.Item);
                            // Refreshes the data store's tree node so the attached copy appears
                            // under it.
                            this._form.updateTreeView(dataStoreNode, newSchema, true);
                        }
                        return true;
                    }
                case ActionMode.CANCEL:
                    // Cancel only removes the dialog, passing true where COMMIT passes false, and
                    // it does not call EndAction here.
                    _form.RemoveUserControl(dialog, true);
                    return true;
            }
            return false;
             
        }

        public bool VisitSchemaFile(SchemaFileNode schema_file, ActionMode mode, params object[] args)
        {
            return DefaultVisit(schema_file, mode, args);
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
