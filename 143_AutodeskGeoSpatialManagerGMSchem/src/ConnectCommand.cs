/*
 * Runs a connect operation by sending a ConnectVisitor, built from the gws reference, through the
 * source item, then records the item the visitor reports as the result. Target stays null until
 * Execute has run, and the command cannot be undone or redone.
 */
namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class ConnectCommand : Command
    {
        private Item source;

        private Item target;

        private IVisitor visitor;

        public ConnectCommand(IGWS gws, Item item)
        {
            source = item;

            target = null;

            visitor = new ConnectVisitor(gws);
        }

        // copy constructor
        public ConnectCommand(ConnectCommand pre)
        {
            // The copy shares the source and target items with pre but gets its visitor from
            // pre.visitor.Clone(), so running the copy does not reuse the original's visitor
            // object.
            this.source =
                pre.source;

            this.target =
                pre.target;

            this.visitor =
                pre.visitor.Clone();
        }

        public Command Clone()
        {
            Command newConnectCommand = new ConnectCommand(this);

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

            // This is read after Accept returns, whatever Accept returned, so Target reflects the
            // visitor even when the connect failed.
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
