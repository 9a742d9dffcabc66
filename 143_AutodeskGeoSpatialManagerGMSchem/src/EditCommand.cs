/*
 * An undoable edit on an item. Execute dispatches the item to an IVisitor in foreground or
 * background mode and records the visitor's resulting target. After a successful foreground run it
 * pushes a copy of itself onto the item's command stack. Undo and Redo replay through the same
 * visitor using the undo and redo modes.
 */
using System;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor {
    /// <summary>
    /// An undoable command resulting in editting source item
    /// </summary>
    public class EditCommand : Command {
        #region Member fields
        private Item source;
        private Item target;
        /// <summary>
        /// Defaults to an EditVisitor. The two-argument constructor replaces it after the
        /// one-argument constructor has run.
        /// </summary>
        private IVisitor visitor;
        #endregion
        
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="item">source item on which command operation will execute.</param>
        public EditCommand(Item item) {
            this.source = item;
            this.target = item;
            visitor = new EditVisitor();
        }

         public EditCommand(Item item, IVisitor visitor)
             : this(item)
        {
            this.visitor = visitor;
        }

        #region Implements Command
        /// <summary>
        /// The copy shares this command's source and the same visitor instance. Its target starts
        /// as the source, not as the target set by Execute.
        /// </summary>
        public Command Clone()
        {
             Command command = new EditCommand(this.source, visitor);
            return command;
        }

        /// <summary>
        /// If must is_forground is set to true, Excute the foregound execution of the command
        /// </summary>
        /// <param name="is_foreground"></param>
        /// <returns></returns>
        public bool Execute(bool is_foreground, params object[] args) {
            Boolean bResult;
            if (is_foreground) {
                bResult = source.Accept(visitor, OperatorMode.EXECUTE_FOREGROUND, args);
                target = visitor.Target;
                // Nothing is pushed when the visit fails or the item has no command stack, so such
                // an edit cannot be undone through the stack.
                if (bResult && Undoable) {
                    CommandStack stack = source.GetCommandStatck();
                    stack.AddCommand(Clone());
                }
                return bResult;
            } else {

                // A background run passes no args and leaves both target and the command stack
                // unchanged.
                return source.Accept(visitor, OperatorMode.EXECUTE_BACKGROUND);
            }
        }

        public bool Undo() {
            return source.Accept(visitor, OperatorMode.UNDO_FOREGROUND);
        }

        public bool Redo() {
            return source.Accept(visitor, OperatorMode.REDO_FOREGROUND);
        }

        /// <summary>
        /// True whenever the source item returns a non-null command stack.
        /// </summary>
        public bool Undoable {
            get {
                 CommandStack stack = source.GetCommandStatck();
                 if (null == stack)
                 {
                     return false;
                 }
                 return true;
            }
        }

        public Item Source {
            get {
                return source;
            }
        }

        public Item Target {
            get {
                return target;
            }
        }
        #endregion
    }
}
