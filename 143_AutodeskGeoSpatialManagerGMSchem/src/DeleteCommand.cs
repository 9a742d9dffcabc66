using OSGeo.FDO.Schema;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// Issues the delete command to be proccessed.
    /// </summary>
    internal class DeleteCommand : Command
    {
        private Item _sourceItem;
        private Item _target;
        private IVisitor _visitor;

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="gws"></param>
        /// <param name="sourceItem"></param>
        public DeleteCommand(IGWS gws, Item sourceItem)
        {
            // Deleting has no separate target, so Target always returns the source item.
            _sourceItem = sourceItem;
            _target = sourceItem;
            _visitor = new DeleteVisitor(gws);
        }

        /// <summary>
        /// Copy constructor
        /// </summary>
        /// <param name="preCommand"></param>
        public DeleteCommand(DeleteCommand preCommand)
        {
            this._sourceItem = preCommand._sourceItem;
            this._target = preCommand._target;
            // The visitor is cloned so that the copy and the original do not share visitor state.
            this._visitor = preCommand._visitor.Clone();
        }

        #region Command Interface Implementation
        /// <summary>
        /// Clone current command.
        /// </summary>
        /// <returns></returns>
        public Command Clone()
        {
            Command newCommand = new DeleteCommand(this);
            return newCommand;
        }

        /// <summary>
        /// Execute command directly or not.
        /// </summary>
        /// <param name="isForground"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        public bool Execute(bool isForground, params object[] args)
        {
            // The flag only chooses the operator mode passed to the visitor; the visitor does the
            // actual delete work.
            bool result = false;
            if (isForground )
            {
                result = _sourceItem.Accept(_visitor, OperatorMode.EXECUTE_FOREGROUND, args);
            }
            else
            {
                result = _sourceItem.Accept(_visitor, OperatorMode.EXECUTE_BACKGROUND, args);
            }
            return result;
        }

        /// <summary>
        /// Is able to be completed with undo manner? 
        /// </summary>
        public bool Undoable
        {
            // A delete cannot be undone, so Undo and Redo always return false.
            get { return false; }
        }

        /// <summary>
        /// Undo the last input.
        /// </summary>
        /// <returns></returns>
        public bool Undo()
        {
            return false;
        }

        /// <summary>
        /// Redo the previous last input.
        /// </summary>
        /// <returns></returns>
        public bool Redo()
        {
            return false;
        }

        /// <summary>
        /// Source could be data store, schema or class.
        /// </summary>
        public Item Source
        {
            get { return _sourceItem; }
        }

        /// <summary>
        /// Target is the same item as the source.
        /// </summary>
        public Item Target
        {
            get { return _target; }
        }
        #endregion
    }
}
