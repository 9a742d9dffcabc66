/*
 * Runs the "new" action in two phases. On EXECUTE, a "fakenew" command creates a placeholder child
 * under the selected item, shows it in the tree and opens the matching edit dialog on it. COMMIT
 * then runs the real "new" command, and CANCEL discards the placeholder. The placeholder and the
 * dialog are held in fields between these calls, so COMMIT or CANCEL must follow an EXECUTE on the
 * same visitor. A data store or schema file opens a schema editor, a schema opens a feature class
 * editor, a feature class opens a property editor, and a service opens a data store editor.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class NewActionVisitor : IActionVisitor
    {
        private SchemaEditorForm _form;
        /// <summary>
        /// Edit dialog opened by the most recent EXECUTE. HandleCommit and HandleRollback remove
        /// it.
        /// </summary>
        private BaseControl dialog = null;
        /// <summary>
        /// Placeholder made by the last successful "fakenew". It must be set by an EXECUTE before
        /// COMMIT or CANCEL, because both of those call Detach on it.
        /// </summary>
        private Item fake = null;

        public NewActionVisitor(SchemaEditorForm form)
        {
            this._form = form;
        }

        /// <summary>
        /// Fallback for node types that cannot create children here. EXECUTE shows the Welcome
        /// page; any other mode returns false.
        /// </summary>
        private bool DefaultVisit(ItemTreeNode node, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                    this.dialog = new Welcome(this._form);
                    _form.DisplayDialog(ref dialog);
                    break;
                default:
                    return false;
            }
            return true;
        }

        /// <summary>
        /// The real "new" command is built against the parent's item, not against the placeholder.
        /// </summary>
        private bool HandleCommit(ItemTreeNode node, params object[] args)
        {
            Command cmd = CommandFactory.CreateCommand(_form.Gws, node.Item, "new");
            // Detach runs before Execute, so the placeholder is detached even when the command
            // then fails.
            this.fake.Detach();

            bool executed = cmd.Execute(true, args);
            // EndAction runs on success and on failure alike.
            ActionManager.GetActionManager.EndAction();

            if (executed)
            {
                Item child = cmd.Target;
                _form.RemoveUserControl(this.dialog, false);
                // The tree is refreshed with cmd.Target, the child the command created.
                _form.updateTreeView(node, child, true);
                _form.updateToolMenu();
                return true;
            }
            else
            {
                // On failure the dialog stays open, but the placeholder has already been detached.
                return false;
            }
        }

        /// <summary>
        /// Detaches the placeholder, removes the dialog, and rebuilds the parent's node from its
        /// item, so the tree loses the placeholder node.
        /// </summary>
        private bool HandleRollback(ItemTreeNode node)
        {
            this.fake.Detach();
            _form.RemoveUserControl(this.dialog, true);
            _form.updateTreeView(node, node.Item, false);
            _form.updateToolMenu();
            return true;
        }

        private void AddTreeNode(ItemTreeNode parent, Item item)
        {
            ItemTreeNode child = item.CreateTreeNode();
            parent.Nodes.Add(child);
            parent.TreeView.SelectedNode = child;
        }

        /// <summary>
        /// Accepts a null node. In every case it moves the selection back to the parent.
        /// </summary>
        private void RemoveTreeNode(ItemTreeNode parent, ItemTreeNode node)
        {
            if (null != node)
            {
                node.Remove();
            }

            parent.TreeView.SelectedNode = parent;
        }

        public bool VisitDataStore(DataStoreNode store, ActionMode mode, params object[] args)
        {

            switch (mode)
            {
                case ActionMode.EXECUTE:
                    {
                        // "fakenew" is executed without the dialog handlers; those handlers are
                        // passed only to the dialog.
                        Command cmd = CommandFactory.CreateCommand(_form.Gws, store.Item, "fakenew");

                        if (cmd.Execute(true))
                        {
                            fake = cmd.Target;
                            // The placeholder appears in the tree before the dialog opens, so it
                            // is visible while the user edits it.
                            _form.updateTreeView(store, fake, false);
                            // Relies on "fakenew" under a data store returning a Schema; any other
                            // type makes the cast throw.
                            this.dialog = new EditSchema(_form, (Schema)fake,
                                (Action.RollbackHandler)args[0], (Action.CommitHandler)args[1], true);
                            _form.DisplayDialog(ref dialog);
                            return true;
                        }

                        // When "fakenew" fails, no dialog opens and the fake field keeps its
                        // earlier value.
                        return false;
                    }

                case ActionMode.COMMIT:
                    return HandleCommit(store, args);


                case ActionMode.CANCEL:
                    return HandleRollback(store);

                    default:
                    return false;

            }
        }

        public bool VisitFeatureClass(FeatureClassNode feature, ActionMode mode, params object[] args)
        {

            switch (mode)
            {
                case ActionMode.EXECUTE:
                    {
                        Command cmd = CommandFactory.CreateCommand(_form.Gws, feature.Item, "fakenew");

                        if (cmd.Execute(true))
                        {
                            fake = cmd.Target;
                            _form.updateTreeView(feature, fake, false);
                            this.dialog = new EditProperty(_form, (Property)fake,
                                (Action.RollbackHandler)args[0], (Action.CommitHandler)args[1], true);
                            _form.DisplayDialog(ref dialog);
                            return true;
                        }

                        return false;
                    }

                case ActionMode.COMMIT:
                    return HandleCommit(feature, args);


                case ActionMode.CANCEL:
                    return HandleRollback(feature);

                default:
                    return false;

            }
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
                        Command cmd = CommandFactory.CreateCommand(_form.Gws, schema.Item, "fakenew");

                        if (cmd.Execute(true))
                        {
                            fake = cmd.Target;
                            _form.updateTreeView(schema, fake, false);
                            // EditFeatureClass takes three boolean flags, all passed as true here.
                            this.dialog = new EditFeatureClass(_form, (FeatureClass)fake, (Action.RollbackHandler)args[0],
                                (Action.CommitHandler)args[1], true, true, true);
                            _form.DisplayDialog(ref dialog);
                            return true;
                        }

                        return false;
                    }

                case ActionMode.COMMIT:
                    return HandleCommit(schema, args);


                case ActionMode.CANCEL:
                    return HandleRollback(schema);

                default:
                    return false;

            }
        }

        public bool VisitSchemaFile(SchemaFileNode file, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                    {
                        Command cmd = CommandFactory.CreateCommand(_form.Gws, file.Item, "fakenew");

                        if (cmd.Execute(true))
                        {
                            fake = cmd.Target;
                            _form.updateTreeView(file, fake, false);
                            this.dialog = new EditSchema(_form, (Schema)fake,
                                (Action.RollbackHandler)args[0], (Action.CommitHandler)args[1], true);
                            _form.DisplayDialog(ref dialog);
                            return true;
                        }

                        return false;
                    }

                case ActionMode.COMMIT:
                    return HandleCommit(file, args);


                case ActionMode.CANCEL:
                    return HandleRollback(file);

                default:
                    return false;

            }
        }

        public bool VisitService(ServiceNode service, ActionMode mode, params object[] args)
        {

            switch (mode)
            {
                case ActionMode.EXECUTE:
                    {
                        Command cmd = CommandFactory.CreateCommand(_form.Gws, service.Item, "fakenew");

                        if (cmd.Execute(true))
                        {
                            fake = cmd.Target;
                            _form.updateTreeView(service, fake, false);
                            this.dialog = new EditDataStore(_form, (DataStore)fake, (Action.RollbackHandler)args[0],
                                (Action.CommitHandler)args[1], true);
                            _form.DisplayDialog(ref dialog);
                            return true;
                        }

                        return false;
                    }

                case ActionMode.COMMIT:
                    return HandleCommit(service, args);


                case ActionMode.CANCEL:
                    return HandleRollback(service);

                default:
                    return false;
            }
        }


        /// <summary>
        /// A schema-file home runs "new" directly on EXECUTE against SourceItem, with no
        /// placeholder and no dialog. Every other mode returns false because nothing is left
        /// pending.
        /// </summary>
        public bool VisitSchemaFileHome(SchemaFileHomeNode home, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                    {
                        Command cmd = CommandFactory.CreateCommand(_form.Gws, home.SourceItem, "new");

                        if (cmd.Execute(true))
                        {
                            // The tree is refreshed with the created item, passing true as the
                            // third argument.
                            _form.updateTreeView(home, cmd.Target, true);
                            return true;
                        }

                        return false;
                    }
                default:
                    return false;
            }
        }
    }
}
