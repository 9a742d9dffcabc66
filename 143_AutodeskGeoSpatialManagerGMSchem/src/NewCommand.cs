/*
 * Command that applies a NewVisitor to its source item. After a successful foreground run, it
 * pushes a copy of itself onto the item's command stack so the run can be undone or redone. Target
 * is read back from the visitor after each foreground run.
 */
namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class NewCommand : Command
    {
        private Item source;
        private Item target;
        private IVisitor visitor;

        public NewCommand(Item item)
        {
           source = item;
           target = null;
           visitor = new NewVisitor();
        }

        /// <summary>
        /// Copies share source and target but get their own visitor clone, so the copy on the stack
        /// does not share a visitor with this command.
        /// </summary>
        public NewCommand(NewCommand pre)
        {
            source = pre.source;
            target = pre.target;
            visitor = pre.visitor.Clone();
        }


        public Command Clone()
        {

            Command clone = new NewCommand(this);

            return clone;
        }


        public bool Execute(bool is_foreground, params object[] args)
        {
            if (is_foreground)
            {

                bool ret = source.Accept(visitor, OperatorMode.EXECUTE_FOREGROUND, args);

                target = visitor.Target;
                // The clone is taken after target is set, so the stacked copy carries the new
                // target. Nothing is recorded when the item has no command stack or the visit
                // fails.
                if (ret && Undoable)
                {
                    CommandStack undos = source.GetCommandStatck();
                    undos.AddCommand(this.Clone());
                }

                return ret;

            }
            else
            {
                // Background runs pass no args, do not update target and are never recorded for
                // undo.
                return source.Accept(visitor, OperatorMode.EXECUTE_BACKGROUND);

            }

            
        }


        public bool Undo()
        {
            // Undo and redo reuse this command's own visitor, so on a stacked copy they work from
            // the visitor cloned when it was recorded.
            return source.Accept(visitor, OperatorMode.UNDO_FOREGROUND);
        }


        public bool Redo()
        {
            return source.Accept(visitor, OperatorMode.REDO_FOREGROUND);
        }


        /// <summary>
        /// True exactly when the source item returns a command stack; this decides whether
        /// successful foreground runs are recorded.
        /// </summary>
        public bool Undoable
        {
            get
            {
                CommandStack undos = source.GetCommandStatck();
                if (undos == null)
                {
                    return false;
                }

                else
                {
                    return true;
                }
            }
        }

        public Item Source
        {
            get
            {
                return source;
            }
        }

        public Item Target
        {
            get
            {
                return target;
            }
        }


    }
}
