namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// Builds a new item by running FakeNewVisitor over the source. It is never undoable and cannot
    /// be cloned.
    /// </summary>
    public class FakeNewCommand : Command
    {
        Item source;
        IVisitor visitor;

        public FakeNewCommand(Item item)
        {
            source = item;
            visitor = new FakeNewVisitor();
        }
        #region Command Members

        public Command Clone()
        {
            // fake new command should not be used as a real command
            return null;
        }

        public bool Execute(bool is_foreground, params object[] args)
        {
            // is_foreground and args are ignored; the visitor always runs in foreground mode.
            return source.Accept(visitor, OperatorMode.EXECUTE_FOREGROUND);
        }

        public bool Undoable
        {
            get { return false; }
        }

        public bool Undo()
        {
            return false;
        }

        public bool Redo()
        {
            return false;
        }
        #endregion

        public Item Source
        {
            get { return source; }
        }
        public Item Target
        {
            get
            {
                // this is created in the visitory, set up the name
                // The controller will check if the name is duplicated
                // and create a new name if necessary
                Item result = this.visitor.Target;
                // Each read of Target resets the name to "fake", overwriting any name given since
                // the last read.
                result.InternalName = "fake";
                return result;
            }
        }
    }
}
