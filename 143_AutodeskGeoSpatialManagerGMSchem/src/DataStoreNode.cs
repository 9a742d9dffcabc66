/*
 * Tree node for a DataStore item. It keeps the store in a typed field and returns it both as the
 * general Item and as SourceItem.
 */
using OSGeo.FDO.Schema;
using OSGeo.FDO.Selection;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class DataStoreNode : ItemTreeNode
    {
        private DataStore _dataStore;

        public DataStoreNode(DataStore dataStore)
            : base(dataStore)
        {
            _dataStore = dataStore;
        }

        public override Item Item
        {
            get { return _dataStore; }
        }

        public DataStore SourceItem
        {
            get { return _dataStore; }
        }

        public override bool Accept(IActionVisitor visitor, ActionMode mode, params object[] args)
        {
            // Double dispatch: VisitDataStore receives this node, so the visitor can reach
            // SourceItem without a cast.
            return visitor.VisitDataStore(this, mode, args);
        }
    }
};
