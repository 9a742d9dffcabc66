/*
 * Runs the "connect" action for tree nodes as a visitor that the action machinery calls once per
 * mode. EXECUTE opens a connection dialog. COMMIT runs the "connect" command and refreshes the
 * tree and tool menu. CANCEL removes the dialog and restores the tree. The dialog created during
 * EXECUTE is kept in a field so that the later COMMIT or CANCEL call on the same visitor can
 * remove it, which means EXECUTE must come first. Only data store and RDBMS provider nodes are
 * handled; every other node type shows the Welcome page on EXECUTE and returns false for any other
 * mode.
 */
using System;
using System.Text;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class ConnectActionVisitor : IActionVisitor
    {
        private SchemaEditorForm _form;
        /// <summary>
        /// Dialog opened by the most recent EXECUTE. COMMIT and CANCEL remove this same instance,
        /// so it holds nothing until an EXECUTE has run.
        /// </summary>
        private BaseControl dialog;
        /// <summary>
        /// Tree view and node that were selected when the connect dialog was opened, captured
        /// during EXECUTE.
        /// </summary>
        private ItemTreeView view;
        private ItemTreeNode node;

        public ConnectActionVisitor(SchemaEditorForm form)
        {
            this._form = form;
        }

        /// <summary>
        /// Fallback for node types that have no connect behaviour. EXECUTE shows the Welcome page
        /// and returns true; COMMIT, CANCEL and any other mode return false.
        /// </summary>
        private bool DefaultVisit(ItemTreeNode node, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                    this.dialog = new Welcome(this._form);
                    // The dialog field is passed by ref, so the form may replace the instance, and
                    // later calls use whatever it leaves in the field.
                    _form.DisplayDialog(ref dialog);
                    break;
                default:
                    return false;
            }
            return true;
        }

        public bool VisitDataStore(DataStoreNode store, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                    // args[0] and args[1] must be the rollback and commit handlers. The casts
                    // throw if the caller passes other types or fewer than two arguments.
                    this.dialog = new ConnectDataStore(_form, store.SourceItem, (Action.RollbackHandler)args[0], (Action.CommitHandler)args[1], true);
                    _form.DisplayDialog(ref dialog);

                    //save this node's information
                    view = _form.CurrentSelectedTreeView;
                    // In this method the selection is captured after the dialog is shown, whereas
                    // the provider branch captures it before.
                    node = (ItemTreeNode)view.SelectedNode;
                    return true;
                case ActionMode.COMMIT:
                    // Shown before Execute so it is on screen while the connect command runs. On
                    // success a second message follows.
                    _form.DisplaySuccessMessage(LocalizedStrings.GetString("Hint.WaitingMessage"));
                    
                    Command cmd = CommandFactory.CreateCommand(_form.Gws, store.SourceItem, "connect");
                    // The commit arguments are handed to the command exactly as they arrive.
                    bool executed = cmd.Execute(true, args);
                    // EndAction runs whether or not the command succeeded, so a failed connect
                    // still ends the action.
                    ActionManager.GetActionManager.EndAction();
                    if (executed)
                    {
                        // On success the dialog is removed, the store's node is rebuilt from
                        // store.Item, and the tool menu is refreshed to match the new state.
                        _form.RemoveUserControl(this.dialog, false);
                        _form.updateTreeView(store, store.Item, false);
                        _form.updateToolMenu();
                        _form.DisplaySuccessMessage(LocalizedStrings.GetString("ConnectVisitor.SuccessfullyConnect"));
                        return true;
                    }
                    else
                    {
                        // On failure the dialog is left in place and neither the tree nor the menu
                        // is refreshed.
                        return false;
                    }
                 case ActionMode.CANCEL:
                    _form.RemoveUserControl(this.dialog, true);
                    _form.updateTreeView(store, store.Item, false);
                    _form.updateToolMenu();
                    return true;
                 default:
                    return false;
            }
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

        /// <summary>
        /// Provider connect works only when Vendor equals "Oracle" exactly, with a case-sensitive
        /// comparison. For any other vendor, EXECUTE opens no dialog and returns false.
        /// </summary>
        public bool VisitRDBMSProvider(RDBMSProviderNode provider, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                    if (provider.SourceItem.Vendor == "Oracle")
                    {
                        view = _form.CurrentSelectedTreeView;
                        node = (ItemTreeNode)view.SelectedNode;

                        this.dialog = new OracleConnect(_form, provider.SourceItem,
                            (Action.RollbackHandler)args[0],(Action.CommitHandler)args[1], true);
                        _form.DisplayDialog(ref dialog);

                        return true;
                    }
                    else
                    {
                        return false;
                    }

                case ActionMode.COMMIT:
                    Command cmd = CommandFactory.CreateCommand(_form.Gws, provider.SourceItem, "connect");

                    // Unlike the data store branch, this branch shows no waiting hint and does not
                    // call EndAction.
                    if (cmd.Execute(true, args))
                    {
                        Item item = cmd.Target;
                        _form.RemoveUserControl(this.dialog, false);
                        // The tree is refreshed with cmd.Target, the item returned by the connect
                        // command, rather than with provider.Item.
                        _form.updateTreeView(provider, item, false);
                        _form.updateToolMenu();
                        _form.DisplaySuccessMessage(LocalizedStrings.GetString("ConnectVisitor.ConnectToService"));

                        return true;
                    }
                    else
                    {
                        return false;
                    }

                case ActionMode.CANCEL:
                    _form.RemoveUserControl(this.dialog, true);
                    _form.updateTreeView(provider, provider.Item, true);

                    // With zero children after the refresh, the provider gets a fake child through
                    // AddFakeTreeNode and is collapsed. With one or more children, it is left as
                    // updateTreeView built it.
                    if (provider.Item.Children.Length == 0)
                    {
                        _form.AddFakeTreeNode(provider);
                        provider.Collapse();
                    }

                    _form.updateToolMenu();

                    return true;

                default:
                    return false;
            }
        }

        public bool VisitSchema(SchemaNode schema, ActionMode mode, params object[] args)
        {
            return DefaultVisit(schema, mode, args);
        }

        public bool VisitSchemaFile(SchemaFileNode file, ActionMode mode, params object[] args)
        {
            return DefaultVisit(file, mode, args);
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
