/*
 * Tree node for a SchemaFile. It exposes the file as both Item and SourceItem and routes visitors
 * to VisitSchemaFile, whose behaviour varies by visitor.
 */
namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class SchemaFileNode : ItemTreeNode
    {
        private SchemaFile _schemaFile;
        public SchemaFileNode(SchemaFile schemaFile)
            : base(schemaFile)
        {
            _schemaFile = schemaFile;
        }

        public override Item Item
        {
            get { return _schemaFile; }
        }

        public SchemaFile SourceItem
        {
            get { return _schemaFile; }
        }

        public override bool Accept(IActionVisitor visitor, ActionMode mode, params object[] args)
        {
            return visitor.VisitSchemaFile(this, mode, args);
        }
    }
}
