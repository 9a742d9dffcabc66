// Autodesk.Map.Catalog.Resource: the map add-on's catalog resource core (the resources a catalog storage holds, their
// addresses and kinds), with the members its callers in 058-060 use.
using System;
using System.Collections.Generic;
using Autodesk.Map.Metadata.Common;
using Autodesk.Map.Metadata.Common.Collections;

namespace Autodesk.Map.Catalog.Resource
{
    /// <summary>The kinds of catalog resources.</summary>
    public enum ResourceType
    {
        ResourceStorageResource, FileResource, FolderResource, MapSessionResource, MapFileSessionResource, MapsResources,
        MapResource, LayerResource, FeatureConnectionResource, FeatureResources, FeatureClassResources, FeatureClassResource,
        SchemaResource, ClassificationSetResource, ClassificationResource, ObjectClassesResource, ObjectClassResource,
        DataStoresResources, DataServiceResources, DataServiceResource, FeatureServer,
        // The map-session resources (059) name their kinds with a prefix.
        ResourceType_MapResource = MapResource, ResourceType_LayerResource = LayerResource, ResourceType_SchemaResource = SchemaResource,
        // The kinds the catalog's export filter (058) sorts resources by: a feature source is a feature connection, a class
        // definition an object class, a document the map session, a folder a folder; the others have no resource here.
        MXHFeatureSourceResource = FeatureConnectionResource, MXHClassDefinitionResource = ObjectClassResource, MXHFolder = FolderResource,
        MXHDocument = MapSessionResource, MXHCoordinateSystem = 100, MXHRasterSourceResource, MXHWmsSourceResource, MXHWfsSourceResource,
        MXHTopoResource, MXHDictionaryDefinition, MXHImageSourceSet, MXHRasterSourceSet
    }

    /// <summary>A storage's state: not connected, connected, or connected with its items ready to be listed.</summary>
    public enum ResourceStorageState { Disconnected, Connected, OkToGetAllItems }

    /// <summary>The storage (a folder, a data store, the map session) that holds resources.</summary>
    public interface IResourceStorage
    {
        ResourceStorageState State { get; }
        /// <summary>The storage's kind as its descriptor names it ("Local" a folder, "MapSession" the current drawing).</summary>
        string Type { get; }
        /// <summary>The connection parameters (a folder storage's "folder").</summary>
        Dictionary<string, string> Parameters { get; set; }
        Resource RootResource { get; }

        ResourceStorageState Connect();
        void Disconnect();

        event ResourceStorageEventHandler ResourceStorageConnected;
        event ResourceStorageEventHandler ResourceStorageToBeDisconnected;
        event ResourceEventHandler ResourceToBeAdded;
        event ResourceEventHandler ResourceAdded;
        event ResourceEventHandler ResourceToBeRemoved;
        event ResourceEventHandler ResourceRemoved;
        event ResourceEventHandler ResourceToBeModified;
        event ResourceEventHandler ResourceModified;

        Resource GetResource(ResourceURI uri);
        void RefreshResource(ResourceURI uri);
        Metadata.Metadata GetResourceMetadata(ResourceURI uri, string standard, ResourceType type);
        void SetResourceMetadata(ResourceURI uri, Metadata.Metadata metadata, ResourceType type);
        IDictionary<string, object> GetResourceAttributes(Resource resource);
        void ExportMetadata(ResourceURI uri, string exportPath, MetadataStorage storage, bool isChild);
        void TryExportMetadata(ResourceURI uri, string exportPath, List<string> existedFiles, List<string> existedFilePaths);
    }

    /// <summary>A resource's address: protocol, host (a drawing, a server), path within the host, and the local file path.</summary>
    public class ResourceURI
    {
        public ResourceURI(string protocol, string host, string path, string localPath)
        {
            Protocol = protocol ?? string.Empty;
            Host = host ?? string.Empty;
            Path = path ?? string.Empty;
            LocalPath = localPath ?? string.Empty;
        }

        public string Protocol { get; private set; }
        public string Host { get; private set; }
        public string Path { get; private set; }
        public string LocalPath { get; private set; }

        /// <summary>The address in full, the key the catalog finds a resource's tree node by.</summary>
        public string FullPath { get { return Protocol + "://" + Host + "/" + Path; } }

        public override string ToString() { return FullPath; }
    }

    /// <summary>A resource of a catalog storage: its address, kind, name, parent and children.</summary>
    public class Resource : IComposite, IDisposable
    {
        protected IResourceStorage _storage;
        protected ResourceURI _identifer;
        protected ResourceType _type;
        protected IComposite _parent;
        protected GenericCollection<IComposite> _items = new GenericCollection<IComposite>();
        string _displayName;

        public Resource(IResourceStorage storage, ResourceURI identifier, ResourceType type)
        {
            _storage = storage;
            _identifer = identifier;
            _type = type;
        }

        public ResourceURI Identifer { get { return _identifer; } }
        public ResourceType Type { get { return _type; } }
        public IResourceStorage Storage { get { return _storage; } }

        /// <summary>The name set for the resource, else the last part of its path (or its local file's name).</summary>
        public virtual string DisplayName
        {
            get
            {
                if (_displayName != null) return _displayName;
                string path = _identifer.Path.Length > 0 ? _identifer.Path : _identifer.LocalPath;
                return path.Substring(path.LastIndexOfAny(new[] { '/', '\\' }) + 1);
            }
            set { _displayName = value; }
        }

        public virtual IComposite Parent { get { return _parent; } set { _parent = value; } }

        /// <summary>Whether the resource's children have been read.</summary>
        public bool IsInitialized { get; set; }

        /// <summary>Whether what the resource stands for is there (a class of an open connection, an existing file).</summary>
        public virtual bool IsAvailable { get { return true; } }

        /// <summary>Reads the resource's children once; the storage tells of each.</summary>
        public void Initialize()
        {
            ResourceStorage storage = _storage as ResourceStorage;
            if (storage != null)
            {
                storage.Read(this);
                return;
            }
            OnInitialize();
            IsInitialized = true;
        }

        protected internal virtual void OnInitialize() { Refresh(); }

        /// <summary>Reads the resource's children from its storage.</summary>
        public virtual void Refresh()
        {
            _items.Clear();
            ResourceStorage storage = _storage as ResourceStorage;
            if (storage == null) return;
            foreach (Resource child in storage.GetChildren(this))
            {
                child.Parent = this;
                _items.Add(child);
            }
        }

        public virtual bool HasChildren { get { return _items.Count > 0; } }
        public virtual GenericCollection<IComposite> Items { get { return _items; } }

        /// <summary>The kind of the resource as the map program's metadata names it (a file's extension by default).</summary>
        public virtual string GetCIPType()
        {
            return System.IO.Path.GetExtension(_identifer.LocalPath).TrimStart('.').ToUpperInvariant();
        }

        public virtual void Dispose() { }
    }
}
