/*
 * Carries out the delete action for nodes in the schema tree. For schemas, feature classes and
 * properties it first asks Schema for the items that depend on the target; if there are any, it
 * only shows a warning listing them. Otherwise, and always for data stores and schema files, it
 * asks for confirmation, runs a "delete" command from CommandFactory on the node's SourceItem in
 * the foreground and, on success, detaches the item, refreshes the parent node and shows a success
 * message. Provider nodes are never deleted, and service and home nodes report success without
 * changing anything.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    class DeleteActionVisitor : IActionVisitor
    {
        /// <summary>
        /// The form supplies the Gws reference for commands and the callbacks for refreshing the
        /// tree and showing messages.
        /// </summary>
        SchemaEditorForm _form;


        public DeleteActionVisitor(SchemaEditorForm form)
        {
            _form = form;
        }



        /// <summary>
        /// Joins the strings with the delimiter before each one when isPrefix is true and after
        /// each one otherwise. For ["A","B"] and '\n' that gives "\nA\nB" or "A\nB\n", and an empty
        /// list gives an empty string.
        /// </summary>
        private string ToString(List<String> lstString, char delimiter, bool isPrefix)
        {
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            foreach (String str in lstString)
            {
                if (isPrefix == true)
                {
                    sb.Append(delimiter + str);
                }
                else
                {
                    sb.Append(str + delimiter);
                }
            }

            return sb.ToString();
        }

        /// <summary>
        /// Returns true only for EXECUTE, taking no action, so nodes routed here count as handled
        /// without any change.
        /// </summary>
        private bool
            DefaultVisit(ItemTreeNode node, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                    {
                        return true;
                    }
                default:
                    return false;
            }
            
        }

        #region IActionVisitor membera
        /// <summary>
        /// Deletes a data store after a yes/no confirmation that has the store's name put into the
        /// message. There is no dependency check, so this returns false only when the user
        /// declines, the command fails or the mode is not EXECUTE.
        /// </summary>
        public bool VisitDataStore(DataStoreNode store, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                    {
                        
                            // HanldeYesNo gets this visitor as its first argument and returns the
                            // DialogResult of the question; any answer but Yes ends with false and
                            // creates no command.
                            System.Windows.Forms.DialogResult result = GMErrorHandler.Instance().HanldeYesNo(this, LocalizedStrings.GetString("DeletAction.ConfirmBeforeDelete").Replace("$(datastore)", store.Name));
                            if (result == System.Windows.Forms.DialogResult.Yes)
                            {
                                // The command runs against SourceItem, while the detach and tree
                                // refresh below work on the node's Item.
                                Command command = CommandFactory.CreateCommand(_form.Gws, store.SourceItem, "delete");


                                bool res = command.Execute(true);

                                if (res == true)
                                {
                                    
                                    // The parent node is taken before Detach and refreshed
                                    // afterwards, so the tree redraws from the parent's item.
                                    ItemTreeNode parent = (ItemTreeNode)store.Parent;

                                    store.Item.Detach();

                                    _form.updateTreeView(parent, parent.Item, true);
                                    _form.DisplaySuccessMessage(LocalizedStrings.GetString("DeleteAction.DeleteDataStoreOK"));
                                    // In this branch the action is ended only after the tree
                                    // refresh and the message.
                                    ActionManager.GetActionManager.EndAction();
                                }

                                return res;
                            }

                        return false;
                    }
                default:
                    return false;
            }
        }

        /// <summary>
        /// Blocks deletion of a class that others depend on. Dependants are looked up from the
        /// item's grandparent with the parent's name and the class name; a non-empty list produces
        /// only a warning and a false result.
        /// </summary>
        public bool VisitFeatureClass(FeatureClassNode feature, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                    {
                        // do check first,
                        System.Collections.Generic.List<String> lstString = Schema.GetClassDependants(feature.Item.Parent.Parent, feature.Item.Parent.Name, feature.Item.Name);
                        // An empty dependants list is the only path that can delete the class.
                        if (lstString.Count == 0)
                        {
                            System.Windows.Forms.DialogResult result = GMErrorHandler.Instance().HanldeYesNo(this, LocalizedStrings.GetString("DeletAction.ConfirmForDelete").Replace("$(ToBeDel)", feature.Name));
                            if (result == System.Windows.Forms.DialogResult.Yes)
                            {
                                Command command = CommandFactory.CreateCommand(_form.Gws, feature.SourceItem, "delete");


                                bool res = command.Execute(true);

                                if (res == true)
                                {
                                    // The action is ended as soon as the command succeeds, before
                                    // the tree is updated.
                                    ActionManager.GetActionManager.EndAction();

                                    ItemTreeNode parent = (ItemTreeNode)feature.Parent;

                                    feature.Item.Detach();

                                    _form.updateTreeView(parent, parent.Item, true);

                                    _form.DisplaySuccessMessage(LocalizedStrings.GetString("DelectAction.DeleteClassOK"));

                                }
                                return res;
                            }

                            return false;
                        }
                        else
                        {
                            String str = LocalizedStrings.GetString("DelectAction.WarnRemoveClass");
                            str = str.Replace("$(ClassName)", feature.Item.Name);
                            // Each dependant name is prefixed with a newline, so each one appears
                            // on its own line where $(Dependants) stood.
                            String strDenpendance = ToString(lstString, '\n', true);
                            str = str.Replace("$(Dependants)", strDenpendance);
                            GMErrorHandler.Instance().HandleWarning(this, str);
                        }

                        // This is reached after the warning, so a class with dependants is never
                        // deleted here.
                        return false;

                    }
                default:
                    return false;
            }
        }

        /// <summary>
        /// Provider nodes are never deleted; every mode returns false.
        /// </summary>
        public bool VisitFileBasedProvider(FileBasedProviderNode provider, ActionMode mode, params object[] args)
        {
            return false;
        }

        /// <summary>
        /// Works as for classes but looks one level higher: dependants come from the
        /// great-grandparent item with the grandparent, parent and property names.
        /// </summary>
        public bool VisitProperty(PropertyNode property, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                    {
                        System.Collections.Generic.List<String> lstString = Schema.GetPropertyDependants(property.Item.Parent.Parent.Parent, property.Item.Parent.Parent.Name, property.Item.Parent.Name, property.Item.Name);
                        if (lstString.Count == 0)
                        {
                            // The confirmation message names the property through its node's Name,
                            // while the dependency lookup and the warning use Item.Name.
                            System.Windows.Forms.DialogResult result = GMErrorHandler.Instance().HanldeYesNo(this, LocalizedStrings.GetString("DeletAction.ConfirmForDelete").Replace("$(ToBeDel)", property.Name));
                            if (result == System.Windows.Forms.DialogResult.Yes)
                            {
                                Command command = CommandFactory.CreateCommand(_form.Gws, property.SourceItem, "delete");


                                bool res = command.Execute(true);

                                if (res == true)
                                {
                                    ActionManager.GetActionManager.EndAction();

                                    ItemTreeNode parent = (ItemTreeNode)property.Parent;

                                    property.Item.Detach();

                                    _form.updateTreeView(parent, parent.Item, true);
                                    _form.DisplaySuccessMessage(LocalizedStrings.GetString("DelectAction.DeletePropertyOK"));
                                }

                                return res;
                            }

                            return false;
                        }
                        else
                        {
                            String str = LocalizedStrings.GetString("DelectAction.WarnRemoveProperty");
                            str = str.Replace("$(PropertyName)", property.Item.Name);
                            String strDenpendance = ToString(lstString, '\n', true);
                            str = str.Replace("$(Dependants)", strDenpendance);
                            GMErrorHandler.Instance().HandleWarning(this, str);
                        }

                        return false;
                    }
                default:
                    return false;
            }
        }

        public bool VisitRDBMSProvider(RDBMSProviderNode provider, ActionMode mode, params object[] args)
        {
            return false;
        }

        /// <summary>
        /// Applies the same dependency check as for classes, keyed on the schema's parent item and
        /// the schema name.
        /// </summary>
        public bool VisitSchema(SchemaNode schema, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                    {
                        System.Collections.Generic.List<String> lstString = Schema.GetSchemaDependants(schema.Item.Parent, schema.Item.Name);
                        if (lstString.Count == 0)
                        {
                            System.Windows.Forms.DialogResult result = GMErrorHandler.Instance().HanldeYesNo(this, LocalizedStrings.GetString("DeletAction.ConfirmForDelete").Replace("$(ToBeDel)", schema.Name));
                            if (result == System.Windows.Forms.DialogResult.Yes)
                            {
                                Command command = CommandFactory.CreateCommand(_form.Gws, schema.SourceItem, "delete");


                                // Only a true result leads to the detach and tree update; a false
                                // result is returned as it is, with no message.
                                bool res = command.Execute(true);

                                if (res == true)
                                {
                                    ActionManager.GetActionManager.EndAction();

                                    ItemTreeNode parent = (ItemTreeNode)schema.Parent;

                                    schema.Item.Detach();
                                    // A schema node with no parent node can't be refreshed through
                                    // a parent, so the form removes the schema node itself.
                                    if (parent != null)
                                    {

                                        _form.updateTreeView(parent, parent.Item, true);
                                    }
                                    else
                                    {
                                        _form.removeSchemaNode(schema, true);
                                    }
                                    _form.DisplaySuccessMessage(LocalizedStrings.GetString("DelectAction.DeleteSchemaOK"));
                                }

                                return res;
                            }

                            return false;

                        }
                        else
                        {
                            String str = LocalizedStrings.GetString("DelectAction.WarnRemoveSchema");
                            str = str.Replace("$(SchemaName)", schema.Item.Name);
                            String strDenpendance = ToString(lstString, '\n', true);
                            str = str.Replace("$(Dependants)", strDenpendance);
                            GMErrorHandler.Instance().HandleWarning(this, str);
                        }

                        return false;
                    }
                default:
                    return false;
            }
        }

        /// <summary>
        /// Schema files get no dependency check. After a successful delete, a parent left with no
        /// child items is given a placeholder child.
        /// </summary>
        public bool VisitSchemaFile(SchemaFileNode file, ActionMode mode, params object[] args)
        {
            switch (mode)
            {
                case ActionMode.EXECUTE:
                    {
                        System.Windows.Forms.DialogResult result = GMErrorHandler.Instance().HanldeYesNo(this, LocalizedStrings.GetString("DeletAction.ConfirmForDelete").Replace("$(ToBeDel)", file.Name));
                        if (result == System.Windows.Forms.DialogResult.Yes)
                        {
                            Command command = CommandFactory.CreateCommand(_form.Gws, file.SourceItem, "delete");


                            bool res = command.Execute(true);

                            if (res == true)
                            {
                                ActionManager.GetActionManager.EndAction();
                                ItemTreeNode parent = (ItemTreeNode)file.Parent;

                                file.Item.Detach();
                                _form.updateTreeView(parent, parent.Item, true);
                                _form.DisplaySuccessMessage(LocalizedStrings.GetString("DelectAction.DeleteSchemaFileOK"));

                                // FAKE
                                if (parent.Item.Children.Length == 0)
                                {

                                    // A DegeneratedItem named "fake" gives the parent a child node
                                    // again, which a TreeView needs in order to show the expand
                                    // marker; collapsing keeps the placeholder out of view.
                                    DegeneratedItem child_item = new DegeneratedItem(parent.Item, "fake", "fake", "");
                                    ItemTreeNode child_node = child_item.CreateTreeNode();
                                    parent.Nodes.Add(child_node);
                                    parent.Collapse();

                                }
                            }

                            return res;
                        }

                        return false;
                    }
                default:
                    return false;
            }
        }

        /// <summary>
        /// Services and schema file homes go to DefaultVisit, so EXECUTE returns true without
        /// deleting anything.
        /// </summary>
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
