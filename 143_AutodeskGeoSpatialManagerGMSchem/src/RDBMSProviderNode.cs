/*
 * Tree node for an RDBMSProvider. It exposes the provider as both Item and SourceItem and routes
 * visitors to VisitRDBMSProvider, keeping the default removable flag of the base class.
 */
using OSGeo.FDO.Selection;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class RDBMSProviderNode : ItemTreeNode
    {
        private RDBMSProvider _rdbmsProvider;

        public RDBMSProviderNode(RDBMSProvider rdbmsProvider)
            : base(rdbmsProvider)
        {
            _rdbmsProvider = rdbmsProvider;
        }

        public override Item Item
        {
            get { return _rdbmsProvider; }
        }

        public RDBMSProvider SourceItem
        {
            get { return _rdbmsProvider; }
        }

        public override bool Accept(IActionVisitor visitor, ActionMode mode, params object[] args)
        {
            return visitor.VisitRDBMSProvider(this, mode, args);
        }
    }
}
