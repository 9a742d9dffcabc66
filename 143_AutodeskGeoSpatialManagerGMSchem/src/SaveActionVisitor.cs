/*
 * Carries out the save action for the selected tree node, acting only in EXECUTE mode. A schema
 * node is saved through a "save" command created for the form's Gws, after which the action is
 * ended and a success message is shown. A schema-file node is refused if empty; otherwise the user
 * picks an XML file, the item takes that path and name, and the same command saves it. Service and
 * home nodes show the Welcome page. Every other node type, and any mode other than EXECUTE,
 * returns false.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.IO;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class SaveActionVisitor:IActionVisitor
    {
        private SchemaEditorForm _form;
        public SaveActionVisitor(SchemaEditorForm form)
        {
            this._form = form;
        }

        /// <summary>
        /// Shows the Welcome control in EXECUTE mode and returns true. Any other mode returns false
        /// and shows nothing.
        /// </summary>
        private bool DefaultVisit(ItemTreeNode node, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                    BaseControl dialog = new Welcome(this._form);
                    _form.DisplayDialog(ref dialog);
                    return true;
            }
            return false;
        }

        #region IActionVisitor 成员

        public bool VisitDataStore(DataStoreNode store, ActionMode mode, params object[] args)
        {
            return false;
        }

        public bool VisitFeatureClass(FeatureClassNode feature, ActionMode mode, params object[] args)
        {
            return false;
        }

        public bool VisitFileBasedProvider(FileBasedProviderNode provider, ActionMode mode, params object[] args)
        {
            return false;
        }

        public bool VisitProperty(PropertyNode property, ActionMode mode, params object[] args)
        {
            return false;
        }

        public bool VisitRDBMSProvider(RDBMSProviderNode provider, ActionMode mode, params object[] args)
        {
            return false;
        }

        public bool VisitSchema(SchemaNode schema, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                    {
                        // The command is created for the schema item behind the node. Passing true
                        // to Execute is kept as in the other save paths.
                        Command cmd = CommandFactory.CreateCommand(_form.Gws, schema.SourceItem,"save");
                        bool result = cmd.Execute(true);
                        // The action is ended whether or not the save succeeded. Only the success
                        // message depends on the result.
                        ActionManager.GetActionManager.EndAction();
                        if (result)
                        {
                            _form.DisplaySuccessMessage(LocalizedStrings.GetString("SaveAction.SaveSchemaOK"));
                        }
                        return result;
                    }
            }
            return false;
        }

        public bool VisitSchemaFile(SchemaFileNode schema_file, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                    // An empty schema file is rejected before any dialog opens, and the action is
                    // not ended on this path.
                    if (schema_file.Item.Children.Length == 0)
                    {
                        GMErrorHandler.Instance().HandleWarning(this,
                            LocalizedStrings.GetString("SaveAction.EmptySchemaError"));
                        return false; 
                    }
                    SaveFileDialog dialog = new SaveFileDialog();
                    dialog.FileName = schema_file.SourceItem.Name;
                    dialog.Filter = "XML files (*.xml)|*.xml";
                    // The dialog opens in the user's documents folder, with the item's current
                    // name proposed and only .xml files listed.
                    dialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                    DialogResult result = dialog.ShowDialog();
                    if (result == DialogResult.OK)
                    {
                        // The item takes the new location before the save runs, so it keeps it
                        // even if the save fails. A chosen path ending in plan.xml sets Name to
                        // plan.xml.
                        schema_file.SourceItem.Path = dialog.FileName;
                        schema_file.SourceItem.Name = Path.GetFileName(dialog.FileName);
                        Command cmd = CommandFactory.CreateCommand(this._form.Gws, schema_file.SourceItem,"save");
                        bool res = cmd.Execute(true);
                        ActionManager.GetActionManager.EndAction();
                        return res;
                    }
                    else
                    {
                        // On cancel, nothing is saved and EndAction is not called.
                        return false;
                    }
            }
            return false;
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
