/*
 * Tree node for a DeneratedItem, exposed as both Item and SourceItem. Accept never calls the
 * visitor and always reports false, so no action runs for this node.
 */
namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class DegenerateNode : ItemTreeNode
    {
        private DegeneratedItem _degenerated;
        public DegenerateNode(DegeneratedItem degenerated)
            : base(degenerated)
        {
            _degenerated = degenerated;
        }

        public override Item Item
        {
            get { return _degenerated; }
        }

        public DegeneratedItem SourceItem
        {
            get { return _degenerated; }
        }

        public override bool Accept(IActionVisitor visitor, ActionMode mode, params object[] args)
        {
            return false;
        }
    }
}
