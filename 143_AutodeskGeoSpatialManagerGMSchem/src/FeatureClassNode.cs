/*
 * Tree node for a FeatureClass. It takes its icon from GetImageIndex and can be removed only while
 * the class's schema element state lacks the used flag.
 */
using OSGeo.FDO.Schema;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class FeatureClassNode : ItemTreeNode
    {
        private FeatureClass _featureClass;
        private bool isRemoveable;

        public FeatureClassNode(FeatureClass featureClass)
            : base(featureClass)
        {
            _featureClass = featureClass;
            ImageIndex = GetImageIndex();
            SelectedImageIndex = ImageIndex;
            // The state is read once here, so a later change to the used flag is not seen until a
            // new node is built.
            isRemoveable = !OSGeo.FDO.Schema.SchemaElementStateExHelper.test(((OSGeo.FDO.Schema.SchemaElement)(OSGeo.FDO.Schema.ClassDefinition)_featureClass).ElementState);
        }

        public override Item Item
        {
            get { return _featureClass; }
        }
        public override bool IsRemoveable
        {
            get { return isRemoveable; }
        }

        public FeatureClass SourceItem
        {
            get { return _featureClass; }
        }

        public override bool Accept(IActionVisitor visitor, ActionMode mode, params object[] args)
        {
            // Routes the visitor to VisitFeatureClass with this node.
            return visitor.VisitFeatureClass(this, mode, args);
        }
    }
}
