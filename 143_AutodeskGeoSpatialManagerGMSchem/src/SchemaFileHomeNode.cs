/*
 * Tree node for a SchemaFileHome. It exposes the item as both Item and SourceItem and routes
 * visitors to VisitSchemaFileHome, keeping the default removable flag of the base class.
 */
namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class SchemaFileHomeNode : ItemTreeNode
    {
        private SchemaFileHome _schemaFileHome;
        public SchemaFileHomeNode(SchemaFileHome schemaFileHome)
            : base(schemaFileHome)
        {
            _schemaFileHome = schemaFileHome;
        }

        public override Item Item
        {
            get { return _schemaFileHome; }
        }

        public SchemaFileHome SourceItem
        {
            get { return _schemaFileHome; }
        }

        public override bool Accept(IActionVisitor visitor, ActionMode mode, params object[] args)
        {
            return visitor.VisitSchemaFileHome(this, mode, args);
        }
    }
}
