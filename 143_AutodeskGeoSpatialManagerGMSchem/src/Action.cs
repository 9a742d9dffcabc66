using System;
using System.Windows.Forms;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// this class represents a concrete atomic action that should be performed when user makes changes in UI
    /// </summary>
    public abstract class Action
    {
        // call back function that are called by the nodes
        public delegate bool CommitHandler(params object[] args);
        public delegate void RollbackHandler();

        protected SchemaEditorForm mainForm;
        protected Item curItem;
        protected ItemTreeNode curNode;

        /// <summary>
        /// The item and the tree node are captured when the action is created and are rechecked in
        /// MainExecute.
        /// </summary>
        protected Action(SchemaEditorForm form, Item curItem, ItemTreeNode curNode)
        {
            this.mainForm = form;
            this.curItem = curItem;
            this.curNode = curNode;
        }

        public abstract IActionVisitor Visitor { get; }

        /// <summary>
        /// main entry for new, impl anges, delete actions
        /// </summary>
        public virtual bool MainExecute()
        {
           // only one session is allowed for schema editor
            if (! mainForm.CheckDialog())
            {
                // A second open session blocks the action.
                return false;
            }

           // check if current treenode is deprecated
            ItemTreeNode check = this.mainForm.getNodeFromKeyPath(this.curItem.GetKeyPath('.'));
            // The node is found again by the item's dot-separated key path. If the tree was
            // rebuilt and the node is no longer the same instance, the action quietly does
            // nothing.
            if (check == null || !check.Equals(this.curNode))
            {
                return false;
            }

            try
            {
                bool ret = Execute();
                if (ret)
                {
                    // The tool menu is refreshed only after a successful action.
                    this.mainForm.updateToolMenu();
                }
                return ret;
            }
            catch (WarningException ex)
            {
                // Specific exceptions are caught before Exception; only unexpected errors also log
                // a stack trace.
                this.mainForm.DisplayWarningMessage(ex.Message);
                return false;
            }
            catch (ErrorException e)
            {
                this.mainForm.DisplayErrorMessage(e.Message);
                return false;
            }
            catch (Exception e)
            {
                this.mainForm.DisplayErrorMessage(e.Message);
                GMErrorHandler.Instance().ConsoleWriteLine(e.StackTrace);
                return false;
            }
        }

        /// <summary>
        /// Drag-and-drop only checks the single-session gate here.
        /// </summary>
        public bool DropOperation()
        {
            if (!mainForm.CheckDialog())
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// The visitor receives Cancel and Commit as callbacks and later calls one of them, so the
        /// result only covers starting the action.
        /// </summary>
        private bool Execute()
        {
            // the customer will call back to commit everything
            // to the model, or discard everything
            bool ret = curNode.Accept(Visitor, ActionMode.EXECUTE,
                new RollbackHandler(Cancel), new CommitHandler(Commit));

            return ret;
        }

        /// <summary>
        /// The arguments are passed straight through to the visitor in COMMIT mode.
        /// </summary>
        public bool Commit(params object[] args) 
        {
            return curNode.Accept(Visitor, ActionMode.COMMIT, args);
        }

        public void Cancel()
        {
            // The action manager is ended before the visitor undoes its work.
            ActionManager.GetActionManager.EndAction();
            curNode.Accept(Visitor, ActionMode.CANCEL);
        }
    }
}
