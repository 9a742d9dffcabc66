/*
 * Tree node for a Service. It exposes the service as both Item and SourceItem and routes visitors
 * to VisitService, keeping the default removable flag.
 */
using OSGeo.FDO.Selection;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class ServiceNode : ItemTreeNode
    {
        private Service _service;

        public ServiceNode(Service service)
            : base(service)
        {
            _service = service;
        }

        public override Item Item
        {
            get { return this._service; }
        }

        public Service SourceItem
        {
            get { return this._service; }
        }

        public override bool Accept(IActionVisitor visitor, ActionMode mode, params object[] args)
        {
            return visitor.VisitService(this, mode, args);
        }
    }
}
