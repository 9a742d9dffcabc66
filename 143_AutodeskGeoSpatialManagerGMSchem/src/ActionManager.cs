using System;
using System.Windows.Forms;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// Holds the one action in progress. A new action starts only after the current one has been
    /// dropped or ended.
    /// </summary>
    public class ActionManager
    {
        #region Constants defining the message type of the action.
        /// <summary>
        /// New action type, including new-schema and new-class
        /// </summary>
        public const string NewActionType = "new";
        /// <summary>
        /// Edit action type, including edit-schema and edit-class
        /// </summary>
        public const string EditActionType = "edit";
        /// <summary>
        /// Delete action type
        /// </summary>
        public const string DeleteActionType = "delete";
        /// <summary>
        /// Import schema action type
        /// </summary>
        public const string ImportSchemaActionType = "importschema";
        /// <summary>
        /// Import XML action type
        /// </summary>
        public const string ImportXMLActionType = "importxml";
        /// <summary>
        /// Import XMI action type
        /// </summary>
        public const string ImportXMIActionType = "importxmi";
        /// <summary>
        /// Export XML action type
        /// </summary>
        public const string ExportXMLActionType = "exportxml";
        /// <summary>
        /// Connect to dataresource action type
        /// </summary>
        public const string ConnectActionType = "connect";
        /// <summary>
        /// Disconnect from dataresource action type
        /// </summary>
        public const string DisconActionType = "disconnect";
        /// <summary>
        /// Save schema action type
        /// </summary>
        public const string SaveActionType = "save";
        #endregion

        /// <summary>
        /// Created lazily on the first read of GetActionManager.
        /// </summary>
        private static ActionManager actionManager;
        private Action curAction;

        /// <summary>
        /// Get the action manager's unique instance
        /// </summary>
        public static ActionManager GetActionManager 
        {
            get
            {
                if (actionManager == null)
                    actionManager = new ActionManager();
                return actionManager;
            }
        }

    
        /// <summary>
        /// Create a action object according to the action type string
        /// </summary>
        /// <param name="actionType">The action type string(enumerate from the type strings)</param>
        /// <param name="mainForm">Main form of the schema editor</param>
        /// <param name="curItem">The item the action is applied to</param>
        /// <returns>Action object corresponding to the action type string,null if there is a uncompleted
        /// action in current.</returns> 
        public Action CreateAction(string actionType, SchemaEditorForm mainForm, Item curItem, ItemTreeNode curNode)
        {
            // An action in progress is asked to drop first. If DropOperation returns false, the
            // current action is cleared and null is returned, so callers must check for null.
            if (curAction != null)
            {
                if (curAction.DropOperation())
                    curAction = GenerateAction(actionType, mainForm, curItem, curNode);
                else curAction = null;
            }   
            else 
            {
                curAction = GenerateAction(actionType, mainForm, curItem, curNode);
            }
            return curAction;
        }

        private Action GenerateAction(string actionType, SchemaEditorForm mainForm, Item curItem, ItemTreeNode curNode)
        {
            Action newAction;
            // Comparisons are exact and case-sensitive. Only the seven types below produce an
            // action; the connect, disconnect and save types, and any unknown string, give null.
            if (actionType == NewActionType)
                newAction = new NewAction(mainForm, curItem, curNode);
            else if (actionType == EditActionType)
                newAction = new EditAction(mainForm, curItem, curNode);
            else if (actionType == DeleteActionType)
                newAction = new DeleteAction(mainForm, curItem, curNode);
            else if (actionType == ImportSchemaActionType)
                newAction = new ImportSchemaAction(mainForm, curItem, curNode);
            else if(actionType == ImportXMLActionType)
                newAction = new ImportXMLAction(mainForm, curItem, curNode);
            else if(actionType == ImportXMIActionType)
                newAction = new ImportXMIAction(mainForm, curItem, curNode);
            else if(actionType == ExportXMLActionType)
                newAction = new ExportXMLAction(mainForm, curItem, curNode);
            else newAction = null;
            return newAction;
        }

        /// <summary>
        /// Set the current action to null
        /// </summary>
        /// <returns>Always true</returns>
        public bool EndAction()
        {
            // Called once an action finishes, so the next CreateAction does not ask it to drop.
            curAction = null;
            return true;
        }

        /// <summary>
        /// Execute the current action
        /// </summary>
        public void Execute()
        {
            // Does nothing when no action is in progress.
            if (curAction != null)
                curAction.MainExecute();
        }
    }
}
