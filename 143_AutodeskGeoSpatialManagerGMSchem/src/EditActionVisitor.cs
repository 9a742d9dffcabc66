/*
 * Routes edit requests for tree nodes by node kind and by action mode. On EXECUTE, schema, feature
 * class and property nodes open their edit control, wired to the rollback and commit handlers
 * passed in args. Data store nodes hand a null control to the form, and every other kind shows the
 * Welcome page. COMMIT runs an "edit" command on the node's item and removes the control only if
 * that succeeds, while CANCEL removes it and redraws the node in every case. Both use the control
 * held in the dialog field, so they must follow an EXECUTE on the same visitor, or use the control
 * given to the constructor. Any mode a node kind does not handle returns false.
 */
using System;
using System.Windows.Forms;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class EditActionVisitor : IActionVisitor
    {
        /// <summary>
        /// Main form that hosts the edit controls, owns the tree view and tool menu, and supplies
        /// Gws for creating commands.
        /// </summary>
        private SchemaEditorForm _form;
        /// <summary>
        /// Control currently shown for the edit; each EXECUTE replaces it, and commit or cancel
        /// removes this same instance from the form.
        /// </summary>
        private BaseControl dialog;

        public EditActionVisitor(SchemaEditorForm form, BaseControl dialog)
        {
            _form = form;
            this.dialog = dialog;
        }

        /// <summary>
        /// Runs the edit command in the foreground with the caller's args passed straight through.
        /// EndAction is called whether the command succeeds or not; on failure the control stays on
        /// the form and false is returned.
        /// </summary>
        private bool HandleCommit(ItemTreeNode node, params object[] args)
        {
            Command cmd = CommandFactory.CreateCommand(_form.Gws, node.Item, "edit");
            bool ret = cmd.Execute(true, args);
            ActionManager.GetActionManager.EndAction();
            if (ret)
            {
                // The false flag here, against true in HandleRollback, is the only difference in
                // how commit and cancel remove the control.
                _form.RemoveUserControl(dialog, false);
                // Redraws the node from its item so the tree shows the committed values, then
                // refreshes the tool menu for the changed item.
                _form.updateTreeView(node, node.Item, false);
                _form.updateToolMenu();
                return true;
            }
            return false;
        }

        /// <summary>
        /// Discards the edit without running any command: removes the control with the rollback
        /// flag set and redraws the node from its unchanged item. It returns true in every case.
        /// </summary>
        private bool HandleRollback(ItemTreeNode node)
        {
            _form.RemoveUserControl(dialog, true);
            _form.updateTreeView(node, node.Item, false);
            _form.updateToolMenu();
            return true;
        }

        public bool VisitDataStore(DataStoreNode store, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                {
                    // Clearing the field before passing it by ref leaves the choice of control to
                    // DisplayDialog, which may write a control back here for a later commit or
                    // cancel.
                    dialog = null;
                    _form.DisplayDialog(ref dialog);
                    return true;
                }
                case ActionMode.COMMIT:
                {
                    return HandleCommit(store, args);
                }
                case ActionMode.CANCEL:
                {
                    return HandleRollback(store);
                }
                default:
                {
                    return false;
                }
            }
        }


        public bool VisitFeatureClass(FeatureClassNode feature, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                {
                    // args must hold at least two items, a RollbackHandler at index 0 and a
                    // CommitHandler at index 1. Fewer items throw IndexOutOfRangeException, and
                    // other types throw InvalidCastException. The control edits the node's
                    // SourceItem.
                    dialog = new EditFeatureClass(_form, feature.SourceItem, (Action.RollbackHandler)args[0], (Action.CommitHandler)args[1], false, false);
                    _form.DisplayDialog(ref dialog);
                    return true;
                }
                case ActionMode.COMMIT:
                {
                    // On COMMIT, args are forwarded unchanged to the edit command rather than read
                    // as handlers.
                    return HandleCommit(feature, args);
                }
                case ActionMode.CANCEL:
                {
                    return HandleRollback(feature);
                }
                default:
                {
                    return false;
                }
            }
        }


        public bool VisitFileBasedProvider(FileBasedProviderNode provider, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                {
                    // Providers are not edited here, so EXECUTE only shows the Welcome page, and
                    // COMMIT and CANCEL fall to default and return false.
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


        public bool VisitProperty(PropertyNode property, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                {
                    // Same args layout as the feature class case: rollback handler first, commit
                    // handler second.
                    dialog = new EditProperty(_form, property.SourceItem, (Action.RollbackHandler)args[0], (Action.CommitHandler)args[1], false);
                    _form.DisplayDialog(ref dialog);
                    return true;
                }
                case ActionMode.COMMIT:
                {
                    return HandleCommit(property, args);
                }
                case ActionMode.CANCEL:
                {
                    return HandleRollback(property);
                }
                default:
                {
                    return false;
                }
            }
        }


        public bool VisitRDBMSProvider(RDBMSProviderNode provider, ActionMode mode, params object[] args)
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


        public bool VisitSchema(SchemaNode schema, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                {
                    // Same two-handler args layout; the control edits the schema's SourceItem.
                    dialog = new EditSchema(_form, schema.SourceItem, (Action.RollbackHandler)args[0], (Action.CommitHandler)args[1], false);
                    _form.DisplayDialog(ref dialog);
                    return true;
                }
                case ActionMode.COMMIT:
                {
                    return HandleCommit(schema, args);
                }
                case ActionMode.CANCEL:
                {
                    return HandleRollback(schema);
                }
                default:
                {
                    return false;
                }
            }
        }


        public bool VisitSchemaFile(SchemaFileNode file, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                {
                    // Schema files, services and the schema file home behave like providers:
                    // Welcome on EXECUTE, false for every other mode.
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


        public bool VisitService(ServiceNode service, ActionMode mode, params object[] args)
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


        public bool VisitSchemaFileHome(SchemaFileHomeNode home, ActionMode mode, params object[] args)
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
    }
}
