/*
 * Wraps an export visitor as a command. Execute passes the source item and its arguments to the
 * visitor in foreground or background mode, then keeps whatever the visitor reports as its target.
 * Clone copies the item and target references but gives the copy its visitor's own Clone.
 */
namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// Exports the item's schemas to an XML file (args[0], the path) through ExportXMLVisitor; like
    /// the import commands it is not undoable.
    /// </summary>
    internal class ExportXMLCommand : Command
    {
        private readonly Item _sourceItem;
        private Item _target;
        private readonly IVisitor _visitor;

        public ExportXMLCommand(Item sourceItem)
        {
            _sourceItem = sourceItem;
            _visitor = new ExportXMLVisitor();
        }

        private ExportXMLCommand(ExportXMLCommand preCommand)
        {
            _sourceItem = preCommand._sourceItem;
            _target = preCommand._target;
            _visitor = preCommand._visitor.Clone();
        }

        public Command Clone()
        {
            return new ExportXMLCommand(this);
        }

        public bool Execute(bool isForground, params object[] args)
        {
            bool ret = _sourceItem.Accept(_visitor, isForground ? OperatorMode.EXECUTE_FOREGROUND : OperatorMode.EXECUTE_BACKGROUND, args);
            // Target is read after Accept returns, so it reflects this run, and it is read even
            // when Accept returns false.
            _target = _visitor.Target;
            return ret;
        }

        public bool Undoable { get { return false; } }
        public bool Undo() { return false; }
        public bool Redo() { return false; }
        public Item Source { get { return _sourceItem; } }
        public Item Target { get { return _target; } }
    }
}
