// Autodesk.Map.Catalog.Resource: the map add-on's catalog resource core (the storages that hold resources, their events,
// the kinds of storage the catalog knows and the folders it keeps connected, the metadata a storage keeps for its
// resources), for their callers in 058 and 059.
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Xml;
using System.Xml.Serialization;
using Autodesk.Map.Metadata;

namespace Autodesk.Map.Catalog.Resource
{
    /// <summary>The names of the map session's folders, which are also their paths.</summary>
    public static class ConstantValue
    {
        public const string FEATURERESOURCES = "Feature Resources";
        public const string OBJECTCLASSES = "Object Classes";
        public const string MAPSRESOURCES = "Maps";
    }

    /// <summary>A resource that keeps its metadata with it.</summary>
    public interface IResourceExtension
    {
        Metadata.Metadata MetadataField { get; set; }
    }

    public enum ResourceModifyAction { Modify, ReplaceResources }

    public class ResourceStorageEventArgs : EventArgs
    {
        public ResourceStorageEventArgs(IResourceStorage storage) { Storage = storage; }
        public IResourceStorage Storage { get; private set; }
    }

    public delegate void ResourceStorageEventHandler(object sender, ResourceStorageEventArgs e);

    public class ResourceEventArgs : EventArgs
    {
        public ResourceEventArgs(Resource source, ResourceModifyAction action) { Source = source; Action = action; }
        public Resource Source { get; private set; }
        public ResourceModifyAction Action { get; private set; }
    }

    public delegate void ResourceEventHandler(object sender, ResourceEventArgs e);

    /// <summary>A parameter of a registered storage (a folder storage's "folder").</summary>
    public class Parameter
    {
        public string Name { get; set; }
        public string Value { get; set; }
    }

    /// <summary>A storage the catalog connects at start (a folder shortcut).</summary>
    public class RegisteredStorage
    {
        [XmlElement("Parameter")]
        public List<Parameter> Parameter { get; set; }
    }

    public class RegisteredStorageSet
    {
        [XmlElement("RegisteredStorage")]
        public List<RegisteredStorage> RegisteredStorage { get; set; }
    }

    /// <summary>A kind of storage: its type, name, the class that implements it and the storages registered of it.</summary>
    public class ResourceStorageDescriptor
    {
        public string Type { get; set; }
        public string DisplayName { get; set; }
        /// <summary>The implementing class, assembly-qualified ("Namespace.Class, Assembly").</summary>
        public string ClassName { get; set; }
        public RegisteredStorageSet RegisteredStorageSet { get; set; }
    }

    /// <summary>The catalog's storage kinds, as kept in its configuration file.</summary>
    [XmlRoot("ResourceStorageConfiguration")]
    public class ResourceStorageConfiguration
    {
        [XmlElement("ResourceStorageDescriptor")]
        public List<ResourceStorageDescriptor> Descriptors { get; set; }
    }

    /// <summary>
    /// Reads the catalog's storage kinds (a user copy of the configuration if there is one, else the one installed with
    /// the program), creates storages of a kind and saves the registered storages back to the user copy.
    /// </summary>
    public class ResourceStorageManager
    {
        public static string INSTALLED_CONFIGURATION_FILE = Path.Combine(Path.GetDirectoryName(typeof(ResourceStorageManager).Assembly.Location), "Support", "Metadata", "ResourceStorageConfiguration.xml");
        public static string CONFIGURATION_FILE = Path.Combine(Path.GetDirectoryName(MetadataConstants.METADATA_CONFIGURATION_FILE), "ResourceStorageConfiguration.xml");

        static readonly XmlSerializer Serializer = new XmlSerializer(typeof(ResourceStorageConfiguration));
        readonly ResourceStorageConfiguration _configuration;

        public ResourceStorageManager()
        {
            string file = File.Exists(CONFIGURATION_FILE) ? CONFIGURATION_FILE : INSTALLED_CONFIGURATION_FILE;
            using (Stream stream = File.OpenRead(file))
                _configuration = (ResourceStorageConfiguration)Serializer.Deserialize(stream);
            if (_configuration.Descriptors == null) _configuration.Descriptors = new List<ResourceStorageDescriptor>();
        }

        public List<ResourceStorageDescriptor> Descriptors { get { return _configuration.Descriptors; } }

        public ResourceStorageDescriptor GetDescriptor(string type)
        {
            return _configuration.Descriptors.Find(d => d.Type == type);
        }

        /// <summary>A new, unconnected storage of the descriptor's kind.</summary>
        public IResourceStorage CreateResourceStorage(ResourceStorageDescriptor descriptor)
        {
            Type type = System.Type.GetType(descriptor.ClassName, false);
            if (type == null)
            {
                // The class's assembly lies beside this one, as the program installs them.
                string[] parts = descriptor.ClassName.Split(',');
                Assembly assembly = Assembly.LoadFrom(Path.Combine(Path.GetDirectoryName(typeof(ResourceStorageManager).Assembly.Location), parts[1].Trim() + ".dll"));
                type = assembly.GetType(parts[0].Trim(), true);
            }
            return (IResourceStorage)Activator.CreateInstance(type, true);
        }

        /// <summary>Writes the storage kinds with their registered storages to the user copy.</summary>
        public void SaveConfiguration()
        {
            Directory.CreateDirectory(Path.GetDirectoryName(CONFIGURATION_FILE));
            using (Stream stream = File.Create(CONFIGURATION_FILE))
                Serializer.Serialize(stream, _configuration);
        }
    }

    /// <summary>
    /// The metadata of one resource in every standard it was written in, as one XML document
    /// (<c>&lt;MetadataStorage&gt;&lt;Metadata standard="..."&gt;content&lt;/Metadata&gt;...</c>).
    /// </summary>
    public class MetadataStorage
    {
        readonly XmlDocument _document = new XmlDocument();

        public MetadataStorage()
        {
            _document.AppendChild(_document.CreateElement("MetadataStorage"));
        }

        public static MetadataStorage Load(string file)
        {
            MetadataStorage storage = new MetadataStorage();
            if (File.Exists(file)) storage._document.Load(file);
            return storage;
        }

        public void Save(string file) { _document.Save(file); }

        XmlElement Entry(string standard)
        {
            foreach (XmlElement entry in _document.DocumentElement.ChildNodes)
                if (entry.GetAttribute("standard") == standard) return entry;
            return null;
        }

        /// <summary>The metadata of the standard, null when there is none.</summary>
        public Metadata.Metadata GetMetadata(string standard)
        {
            XmlElement entry = Entry(standard);
            XmlElement content = entry == null ? null : entry.FirstChild as XmlElement;
            if (content == null) return null;
            XmlDocument document = new XmlDocument();
            return new Metadata.Metadata(standard, (XmlElement)document.AppendChild(document.ImportNode(content, true)));
        }

        public void SetMetadata(Metadata.Metadata metadata)
        {
            XmlElement entry = Entry(metadata.Standard);
            if (entry == null)
            {
                entry = _document.CreateElement("Metadata");
                entry.SetAttribute("standard", metadata.Standard);
                _document.DocumentElement.AppendChild(entry);
            }
            entry.RemoveAll();
            entry.SetAttribute("standard", metadata.Standard);
            entry.AppendChild(_document.ImportNode(metadata.Content, true));
        }

        public bool IsEmpty { get { return !_document.DocumentElement.HasChildNodes; } }

        /// <summary>The standards the storage holds metadata of.</summary>
        public IEnumerable<string> Standards
        {
            get
            {
                foreach (XmlElement entry in _document.DocumentElement.ChildNodes) yield return entry.GetAttribute("standard");
            }
        }
    }

    /// <summary>
    /// What every storage shares: its state and parameters, its root resource, its events, resources found by address
    /// among those read so far, and export of the metadata its resources keep.
    /// </summary>
    public abstract class ResourceStorage : IResourceStorage
    {
        protected ResourceStorageState _state = ResourceStorageState.Disconnected;
        protected Resource _root;

        public ResourceStorageState State { get { return _state; } }
        public abstract string Type { get; }
        public Dictionary<string, string> Parameters { get; set; }
        public Resource RootResource { get { return _root; } }

        public event ResourceStorageEventHandler ResourceStorageConnected;
        public event ResourceStorageEventHandler ResourceStorageToBeDisconnected;
        public event ResourceEventHandler ResourceToBeAdded;
        public event ResourceEventHandler ResourceAdded;
        public event ResourceEventHandler ResourceToBeRemoved;
        public event ResourceEventHandler ResourceRemoved;
        public event ResourceEventHandler ResourceToBeModified;
        public event ResourceEventHandler ResourceModified;

        /// <summary>The root resource of the storage, null when what the parameters name cannot be reached.</summary>
        protected abstract Resource CreateRoot();

        /// <summary>The children of a resource, read from what the storage stands for.</summary>
        protected internal abstract IEnumerable<Resource> GetChildren(Resource parent);

        public abstract Metadata.Metadata GetResourceMetadata(ResourceURI uri, string standard, ResourceType type);
        public abstract void SetResourceMetadata(ResourceURI uri, Metadata.Metadata metadata, ResourceType type);
        public abstract IDictionary<string, object> GetResourceAttributes(Resource resource);

        /// <summary>Makes the root resource of what the parameters name and tells of the connection.</summary>
        public ResourceStorageState Connect()
        {
            if (_state != ResourceStorageState.Disconnected) return _state;
            _root = CreateRoot();
            if (_root == null) return _state;
            _state = ResourceStorageState.Connected;
            if (ResourceStorageConnected != null) ResourceStorageConnected(this, new ResourceStorageEventArgs(this));
            return _state;
        }

        public void Disconnect()
        {
            if (_state == ResourceStorageState.Disconnected) return;
            if (ResourceStorageToBeDisconnected != null) ResourceStorageToBeDisconnected(this, new ResourceStorageEventArgs(this));
            _root.Dispose();
            OnDisconnected();
            _state = ResourceStorageState.Disconnected;
        }

        /// <summary>Lets go of what the storage opened while connected.</summary>
        protected virtual void OnDisconnected() { }

        /// <summary>
        /// Reads a resource's children with the storage ready to give all its items, then tells of each child.
        /// </summary>
        protected internal void Read(Resource resource)
        {
            ResourceStorageState state = _state;
            _state = ResourceStorageState.OkToGetAllItems;
            try
            {
                resource.OnInitialize();
                resource.IsInitialized = true;
            }
            finally { _state = state; }
            foreach (Resource child in resource.Items)
            {
                if (child.Parent == null) child.Parent = resource;
                if (ResourceToBeAdded != null) ResourceToBeAdded(this, new ResourceEventArgs(child, ResourceModifyAction.Modify));
                if (ResourceAdded != null) ResourceAdded(this, new ResourceEventArgs(child, ResourceModifyAction.Modify));
            }
        }

        /// <summary>The resource of the address, its parents read on the way; null when there is none.</summary>
        public Resource GetResource(ResourceURI uri)
        {
            return Find(_root, uri.FullPath);
        }

        Resource Find(Resource resource, string fullPath)
        {
            if (resource == null) return null;
            if (resource.Identifer.FullPath == fullPath) return resource;
            if (!resource.IsInitialized) Read(resource);
            foreach (Resource child in resource.Items)
            {
                string path = child.Identifer.FullPath;
                if (fullPath == path || fullPath.StartsWith(path.TrimEnd('/') + "/"))
                    return Find(child, fullPath);
            }
            return null;
        }

        /// <summary>Reads the resource's children again when they had been read (those gone are told of first).</summary>
        public void RefreshResource(ResourceURI uri)
        {
            Resource resource = GetResource(uri);
            if (resource == null) throw new Exceptions.ResourceNotFoundException(uri.FullPath);
            if (!resource.IsInitialized) return;
            foreach (Resource child in resource.Items)
            {
                if (ResourceToBeRemoved != null) ResourceToBeRemoved(this, new ResourceEventArgs(child, ResourceModifyAction.Modify));
                if (ResourceRemoved != null) ResourceRemoved(this, new ResourceEventArgs(child, ResourceModifyAction.Modify));
            }
            Read(resource);
        }

        /// <summary>The file a resource's metadata is exported to: its display name with the metadata extension.</summary>
        protected virtual string ExportFile(Resource resource, string exportPath)
        {
            string name = resource.DisplayName;
            foreach (char c in Path.GetInvalidFileNameChars()) name = name.Replace(c, '_');
            return Path.Combine(exportPath, name + MetadataConstants.METADATA_TEMPLATE_EXTENSION);
        }

        /// <summary>
        /// Writes the metadata the resource keeps, in every standard, to its file in the export folder; a child's
        /// resources (isChild) are written with it.
        /// </summary>
        public void ExportMetadata(ResourceURI uri, string exportPath, MetadataStorage storage, bool isChild)
        {
            Resource resource = GetResource(uri);
            if (resource == null) throw new Exceptions.ResourceNotFoundException(uri.FullPath);
            Collect(resource, storage);
            if (isChild)
            {
                if (!resource.IsInitialized) resource.Initialize();
                foreach (Resource child in resource.Items) Collect(child, storage);
            }
            if (!storage.IsEmpty) storage.Save(ExportFile(resource, exportPath));
        }

        void Collect(Resource resource, MetadataStorage storage)
        {
            foreach (string standard in KeptStandards(resource))
            {
                Metadata.Metadata metadata = GetResourceMetadata(resource.Identifer, standard, resource.Type);
                if (metadata != null) storage.SetMetadata(metadata);
            }
        }

        /// <summary>The standards the resource keeps metadata in.</summary>
        protected abstract IEnumerable<string> KeptStandards(Resource resource);

        /// <summary>Adds the file the resource's export would write when it is there already.</summary>
        public void TryExportMetadata(ResourceURI uri, string exportPath, List<string> existedFiles, List<string> existedFilePaths)
        {
            Resource resource = GetResource(uri);
            if (resource == null) return;
            string file = ExportFile(resource, exportPath);
            if (File.Exists(file) && !existedFilePaths.Contains(file))
            {
                existedFiles.Add(Path.GetFileName(file));
                existedFilePaths.Add(file);
            }
        }
    }
}

namespace Autodesk.Map.Catalog.Exceptions
{
    /// <summary>No resource of the storage has the address.</summary>
    public class ResourceNotFoundException : System.IO.FileNotFoundException
    {
        public ResourceNotFoundException(string fullPath) : base("Resource not found: " + fullPath, fullPath) { }
    }
}
