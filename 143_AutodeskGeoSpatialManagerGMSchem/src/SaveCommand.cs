/*
 * Runs a save by sending a SaveVisitor through the source item in foreground or background mode
 * and returns the visitor's result. Unlike the connect commands it never reads a target from the
 * visitor, so Target is always the source item, and it cannot be undone.
 */
namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class SaveCommand : Command
    {
        // where the operation starts from 
        private Item _sourceItem;

        // the item that results from the SAVE operation
        private Item _target;

        private IVisitor _visitor;

        public SaveCommand(Item sourceItem)
        {
            _sourceItem = sourceItem;

            _target = sourceItem; // in the instance of "Save default", _target equals _sourceItem

            _visitor = new SaveVisitor();
        }

        // copy constructor 
        public SaveCommand(SaveCommand preCommand)
        {
            this._sourceItem =
                preCommand._sourceItem;

            this._target =
                preCommand._target;

            // Only the visitor is cloned; the copy refers to the same source and target items.
            this._visitor =
                preCommand._visitor.Clone();
        }

        public Command Clone()
        {
            Command newSaveCommand = new SaveCommand(this);

            return newSaveCommand;
        }

        public bool Execute(bool isForground, params object[] args)
        {
            bool ret = false;

            if (isForground == true)
            {
                // The result of Accept is returned directly, and no field changes, whether the
                // save succeeds or fails.
                ret = _sourceItem.Accept(_visitor, OperatorMode.EXECUTE_FOREGROUND, args);
            }
            else
            {
                ret = _sourceItem.Accept(_visitor, OperatorMode.EXECUTE_BACKGROUND, args);
            }

            return ret;
        }

        /// <summary>
        /// This is always false, so Undo and Redo have nothing to reverse and also return false.
        /// </summary>
        public bool Undoable
        {
            get
            {
                return false;
            }
        }

        public bool Undo()
        {
            return false;
        }

        public bool Redo()
        {
            return false;
        }

        public Item Source
        {
            get
            {
                return _sourceItem;
            }
        }

        public Item Target
        {
            get
            {
                return _target;
            }
        }


    }

}
