/*
 * Tree node for a Schema. It always gets image index 0 from GetImageIndex and can be removed only
 * while the schema's element state lacks the used flag.
 */
using OSGeo.FDO.Schema;
using OSGeo.FDO.Selection;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class SchemaNode : ItemTreeNode
    {
        private Schema _schema;
        private bool isRemoveable;
        public SchemaNode(Schema schema)
            : base(schema)
        {
            _schema = schema;

            ImageIndex = GetImageIndex();
            SelectedImageIndex = ImageIndex;
            // The state is read once here, so a change to the used flag is not seen until the node
            // is rebuilt.
            isRemoveable = !OSGeo.FDO.Schema.SchemaElementStateExHelper.test(((OSGeo.FDO.Schema.SchemaElement)(OSGeo.FDO.Schema.FeatureSchema)_schema).ElementState);

        }

        public override Item Item
        {
            get { return this._schema; }
        }

        public override bool IsRemoveable
        {
            get { return isRemoveable;}
        }
        public Schema SourceItem
        {
            get { return this._schema; }
        }

        public override bool Accept(IActionVisitor visitor, ActionMode mode, params object[] args)
        {
            return visitor.VisitSchema(this, mode, args);
        }
    }
}
