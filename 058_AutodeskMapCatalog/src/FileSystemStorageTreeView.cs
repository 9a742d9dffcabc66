/*
 * Defines tree nodes for a Windows Forms tree view that wrap catalog objects: one node wraps a
 * storage descriptor, one wraps a resource, and a storage node derives from the resource node. The
 * storage node passes null to its base and overrides Source, so its resource always comes from the
 * wrapped storage's root.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.Map.Catalog.Resource;

namespace Autodesk.Map.Catalog
{
    public class ResourceStorageDescriptorTreeNode : TreeNode
    {
        protected ResourceStorageDescriptor _descriptor;

        public ResourceStorageDescriptorTreeNode(ResourceStorageDescriptor descriptor)
        {
            _descriptor = descriptor;
        }

        public virtual ResourceStorageDescriptor Descriptor
        {
            get { return _descriptor; }
        }
    }

    public class ResourceTreeNode : TreeNode
    {
        protected Resource.Resource _resource;
        /// <summary>
        /// Each resource node builds its own placeholder child here; this code never adds it to
        /// Nodes.
        /// </summary>
        protected TreeNode _dummyNode;
        /// <summary>
        /// Child nodes keyed by string; starts empty and nothing here adds to it.
        /// </summary>
        protected Dictionary<string, ResourceTreeNode> _invisibleNodes;

        public ResourceTreeNode(Resource.Resource resource)
        {
            _resource = resource;
            _dummyNode = new TreeNode("^-^");
            _invisibleNodes = new Dictionary<string, ResourceTreeNode>();
        }

        public virtual Resource.Resource Source
        {
            get { return _resource; }
        }

        public virtual TreeNode DummyNode
        {
            get { return _dummyNode; }
        }

        public virtual Dictionary<string, ResourceTreeNode> InvisibleNodes
        {
            get { return _invisibleNodes; }
        }
    }

    public class ResourceStorageTreeNode : ResourceTreeNode
    {
        protected IResourceStorage _storage;
        protected RegisteredStorage _storageEntry;

        public ResourceStorageTreeNode(IResourceStorage storage)
            : base(null)
        {
            _storage = storage;
            _storageEntry = null;
        }

        public virtual IResourceStorage Storage
        {
            get { return _storage; }
        }

        public override Resource.Resource Source
        {
            get
            {
                // Read anew on each access, so a changed root shows up at once; a null storage
                // throws NullReferenceException here.
                return _storage.RootResource;
            }
        }

        /// <summary>
        /// Null after construction until a caller sets it.
        /// </summary>
        public virtual RegisteredStorage StorageEntry
        {
            get { return this._storageEntry; }
            set { this._storageEntry = value; }
        }
    }
}
