/*
 * Tree node for a FileBasedProvider. It exposes the provider as both Item and SourceItem and
 * routes visitors to VisitFileBasedProvider, keeping the default removable flag of the base class.
 */
namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class FileBasedProviderNode : ItemTreeNode
    {
        private FileBasedProvider _fileBasedProvider;

        public FileBasedProviderNode(FileBasedProvider provider)
            : base(provider)
        {
            _fileBasedProvider = provider;
        }

        public override Item Item
        {
            get { return _fileBasedProvider; }
        }

        public FileBasedProvider SourceItem
        {
            get { return _fileBasedProvider; }
        }

        public override bool Accept(IActionVisitor visitor, ActionMode mode, params object[] args)
        {
            return visitor.VisitFileBasedProvider(this, mode, args);
        }
    }
}
