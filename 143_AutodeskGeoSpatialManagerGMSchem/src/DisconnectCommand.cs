/*
 * Runs a disconnect operation by passing a DisconnectVisitor, built from the gws reference,
 * through the source item in foreground or background mode as asked. Afterwards it keeps the item
 * the visitor reports as Target. It is not undoable, and Undo and Redo always return false.
 */
namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    class DisconnectCommand : Command
    {
        private Item source;

        private Item target;

        private IVisitor visitor;

        public DisconnectCommand(IGWS gws, Item item)
        {
            source = item;

            target = null;

            visitor = new DisconnectVisitor(gws);
        }

        // copy constructor
        public DisconnectCommand(DisconnectCommand pre)
        {
            // A copy refers to the same source and target items, while its visitor comes from
            // Clone on the original's visitor.
            this.source =
                pre.source;

            this.target =
                pre.target;

            this.visitor =
                pre.visitor.Clone();
        }

        public Command Clone()
        {
            Command newConnectCommand = new DisconnectCommand(this);

            return newConnectCommand;
        }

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

        public bool Execute(bool is_foreground, params object[] args)
        {
            bool ret = false;

            if (is_foreground == true)
            {
                ret = source.Accept(visitor, OperatorMode.EXECUTE_FOREGROUND, args);
            }
            else
            {
                ret = source.Accept(visitor, OperatorMode.EXECUTE_BACKGROUND, args);
            }

            // Target stays null until Execute has run, then holds whatever the visitor reports.
            target = visitor.Target; // set target

            return ret;
        }

        public Item Source
        {
            get { return source; }
        }

        public Item Target
        {
            get { return target; }
        }
    }

}
