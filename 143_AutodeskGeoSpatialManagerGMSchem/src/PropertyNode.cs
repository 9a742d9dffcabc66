/*
 * Tree node for a Property. Its icon follows the property type through GetImageIndex, and it can
 * be removed only while the property's schema element state lacks the used flag.
 */
using OSGeo.FDO.Schema;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class PropertyNode : ItemTreeNode
    {
        private Property _property;
        private bool isRemoveable;
        public PropertyNode(Property property)
            : base(property)
        {
            _property = property;
            ImageIndex = GetImageIndex();
            SelectedImageIndex = ImageIndex;
            // The state is read once at construction, so setting or clearing the used flag later
            // does not change IsRemoveable for this node.
            isRemoveable = !OSGeo.FDO.Schema.SchemaElementStateExHelper.test(((OSGeo.FDO.Schema.SchemaElement)(OSGeo.FDO.Schema.PropertyDefinition)_property).ElementState);
        }

        public override Item Item
        {
            get { return _property; }
        }

        public override bool IsRemoveable
        {
            get { return isRemoveable; }
        }
        public Property SourceItem
        {
            get { return _property; }
        }

        public override bool Accept(IActionVisitor visitor, ActionMode mode, params object[] args)
        {
            return visitor.VisitProperty(this, mode, args);
        }
    }
}
