/*
 * Handles the disconnect action for each kind of tree node. Only a service node does real work in
 * EXECUTE mode: it runs a disconnect command, removes the service item, refreshes the parent in
 * the tree and clears the current action in ActionManager. Every other node type falls back to
 * DefaultVisit, which just shows the Welcome panel. COMMIT and CANCEL return false everywhere.
 */
using OSGeo.FDO.Connections;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
	class DisconnectActionVisitor : IActionVisitor
	{
		SchemaEditorForm _form;
		/// <summary>
		/// Last panel handed to the form. It is passed by ref to DisplayDialog, so the form may
		/// replace the reference.
		/// </summary>
		private BaseControl dialog;
		
		public DisconnectActionVisitor(SchemaEditorForm form)
		{
			_form = form;
		}

        /// <summary>
        /// Shows the Welcome panel and returns true in EXECUTE mode. Any other mode returns false
        /// and does nothing.
        /// </summary>
        private bool DefaultVisit(ItemTreeNode node, ActionMode mode, params object[] args) {
            switch (mode) {
                case ActionMode.EXECUTE:
                    dialog = new Welcome(_form);
                    _form.DisplayDialog(ref dialog);
                    return true;
            }
            return false;
        }

        public bool VisitDataStore(DataStoreNode store, ActionMode mode, params object[] args) {
            return DefaultVisit(store, mode, args);
        }

        public bool VisitFeatureClass(FeatureClassNode feature, ActionMode mode, params object[] args) {
            return DefaultVisit(feature, mode, args);
        }

        public bool VisitFileBasedProvider(FileBasedProviderNode provider, ActionMode mode, params object[] args) {
            return DefaultVisit(provider, mode, args);
        }

        public bool VisitProperty(PropertyNode property, ActionMode mode, params object[] args) {
            return DefaultVisit(property, mode, args);
        }

        public bool VisitRDBMSProvider(RDBMSProviderNode provider, ActionMode mode, params object[] args) {
            return DefaultVisit(provider, mode, args);
        }

        public bool VisitSchema(SchemaNode schema, ActionMode mode, params object[] args) {
            return DefaultVisit(schema, mode, args);
        }


        public bool VisitSchemaFile(SchemaFileNode file, ActionMode mode, params object[] args) {
            return DefaultVisit(file, mode, args);
        }

        public bool VisitService(ServiceNode service, ActionMode mode, params object[] args) {
            switch (mode) {
                case ActionMode.EXECUTE:
                    // Runs the disconnect command in the foreground. The tree is changed only if
                    // the command reports success, and its result is what this method returns.
                    Command command = CommandFactory.CreateCommand(_form.Gws, service.SourceItem, "disconnect");
                    bool bDisconnect = command.Execute(true);
                    if (bDisconnect) {
                        // The parent node is read before the item is detached, and the parent is
                        // then refreshed from its own item.
                        ItemTreeNode parentNode = (ItemTreeNode)service.Parent;
                        service.Item.Detach();

                        _form.updateTreeView(parentNode, (Item)parentNode.Item, true);
                        _form.DisplaySuccessMessage("disconnect the service successfully.");
                        dialog = new Welcome(_form);
                        _form.DisplayDialog(ref dialog);

						
						// When the parent has no children left, a DegeneratedItem named fake is
						// added under it as a tree node and the parent is collapsed.
						if((parentNode.Item.Children).Length == 0)
						{
							Item newFakeNode = (Item)new DegeneratedItem(parentNode.Item, "fake", "fake", "");
							ItemTreeNode itn = newFakeNode.CreateTreeNode();
							parentNode.Nodes.Add(itn);
							parentNode.Collapse();
						}

                        // Clears ActionManager's current action, so the next CreateAction builds a
                        // new action without first calling DropOperation on this one.
                        ActionManager.GetActionManager.EndAction();
                    }
                    return bDisconnect;
                case ActionMode.COMMIT:
                    return false;
                case ActionMode.CANCEL:
                    return false;
            }
            return false;
        }


        public bool VisitSchemaFileHome(SchemaFileHomeNode home, ActionMode mode, params object[] args) {
            return DefaultVisit(home, mode, args);
        }
    }
}
