// Stand-in for the map server platform API: resource identifiers and the resource service over an
// in-memory repository (resource content, metadata and named data, enumerated by folder).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml.Linq;

namespace OSGeo.MapGuide
{
    public class MgResourceType
    {
        public const string FeatureSource = "FeatureSource";
        public const string LayerDefinition = "LayerDefinition";
        public const string MapDefinition = "MapDefinition";
        public const string DrawingSource = "DrawingSource";
        public const string SymbolDefinition = "SymbolDefinition";
        public const string WatermarkDefinition = "WatermarkDefinition";
        public const string Folder = "Folder";
    }

    public class MgRepositoryType
    {
        public const string Library = "Library";
        public const string Session = "Session";
    }

    /// <summary>A resource path: <c>Library://Folder/Name.Type</c>, or a folder <c>Library://Folder/</c>.</summary>
    public partial class MgResourceIdentifier : MgSerializable
    {
        private string repositoryType = MgRepositoryType.Library;
        private string repositoryName = string.Empty;
        private string path = string.Empty;
        private string name = string.Empty;
        private string resourceType = MgResourceType.Folder;

        public MgResourceIdentifier(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }

        public MgResourceIdentifier(string resource)
        {
            int scheme = resource.IndexOf(":", StringComparison.Ordinal);
            if (scheme <= 0 || resource.Length < scheme + 3 || resource.Substring(scheme, 3) != "://")
                throw new MgInvalidRepositoryTypeException(resource);
            repositoryType = resource.Substring(0, scheme);
            string rest = resource.Substring(scheme + 3);
            if (repositoryType == MgRepositoryType.Session)
            {
                int colon = rest.IndexOf("//", StringComparison.Ordinal);
                repositoryName = colon < 0 ? string.Empty : rest.Substring(0, colon);
                rest = colon < 0 ? rest : rest.Substring(colon + 2);
            }
            if (rest.Length == 0 || rest.EndsWith("/"))
            {
                path = rest.TrimEnd('/');
                return;
            }
            int slash = rest.LastIndexOf('/');
            path = slash < 0 ? string.Empty : rest.Substring(0, slash);
            string leaf = slash < 0 ? rest : rest.Substring(slash + 1);
            int dot = leaf.LastIndexOf('.');
            if (dot < 0)
                throw new MgInvalidResourceTypeException(resource);
            name = leaf.Substring(0, dot);
            resourceType = leaf.Substring(dot + 1);
        }

        public string GetRepositoryType() { return repositoryType; }
        public string GetPath() { return path; }
        public string GetName() { return name; }
        public string Name { get { return name; } set { name = value; } }
        public string GetResourceType() { return resourceType; }
        public bool IsFolder() { return resourceType == MgResourceType.Folder; }

        public override string ToString()
        {
            var sb = new StringBuilder(repositoryType).Append("://");
            if (repositoryType == MgRepositoryType.Session)
                sb.Append(repositoryName).Append("//");
            if (path.Length > 0)
                sb.Append(path).Append('/');
            if (!IsFolder())
                sb.Append(name).Append('.').Append(resourceType);
            return sb.ToString();
        }
    }

    public partial class MgException : Exception
    {
        public MgException(string message) : base(message) { }
        public string GetExceptionMessage() { return Message; }
        public string GetDetails() { return Message; }
    }

    public class MgInvalidRepositoryTypeException : MgException
    {
        public MgInvalidRepositoryTypeException(string resource) : base("Invalid repository type: " + resource) { }
    }

    public class MgInvalidResourceTypeException : MgException
    {
        public MgInvalidResourceTypeException(string resource) : base("Invalid resource type: " + resource) { }
    }

    public partial class MgResourceNotFoundException : MgException
    {
        public MgResourceNotFoundException(string resource) : base("Resource not found: " + resource) { }
    }

    public class MgResourceDataNotFoundException : MgException
    {
        public MgResourceDataNotFoundException(string resource) : base("Resource data not found: " + resource) { }
    }

    public class MgDuplicateResourceException : MgException
    {
        public MgDuplicateResourceException(string resource) : base("Resource already exists: " + resource) { }
    }

    /// <summary>The resource service. Its members work on the stand-in's repository, which all
    /// services of the process share as a site's services share one repository.</summary>
    public class MgResourceService : MgService
    {
        private sealed class Entry
        {
            public string Content;
            public string Header;
            public string Metadata;
            public readonly Dictionary<string, KeyValuePair<string, byte[]>> Data = new Dictionary<string, KeyValuePair<string, byte[]>>();
        }

        private static readonly Dictionary<string, Entry> Repository = new Dictionary<string, Entry>(StringComparer.Ordinal);

        protected MgResourceService(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        protected internal MgResourceService() { }

        private static Entry Find(MgResourceIdentifier resource)
        {
            Entry entry;
            lock (Repository)
                if (Repository.TryGetValue(resource.ToString(), out entry))
                    return entry;
            throw new MgResourceNotFoundException(resource.ToString());
        }

        public virtual bool ResourceExists(MgResourceIdentifier resource)
        {
            lock (Repository)
                return Repository.ContainsKey(resource.ToString());
        }

        public virtual void SetResource(MgResourceIdentifier resource, MgByteReader content, MgByteReader header)
        {
            lock (Repository)
            {
                Entry entry;
                if (!Repository.TryGetValue(resource.ToString(), out entry))
                    Repository[resource.ToString()] = entry = new Entry();
                if (content != null)
                    entry.Content = content.ToString();
                if (header != null)
                    entry.Header = header.ToString();
            }
        }

        public virtual MgByteReader GetResourceContent(MgResourceIdentifier resource)
        {
            Entry entry = Find(resource);
            if (entry.Content == null)
                throw new MgResourceNotFoundException(resource.ToString());
            return new MgByteReader(entry.Content, MgMimeType.Xml);
        }

        public virtual void DeleteResource(MgResourceIdentifier resource)
        {
            string id = resource.ToString();
            lock (Repository)
                foreach (string key in Repository.Keys.Where(k => k == id || (resource.IsFolder() && k.StartsWith(id, StringComparison.Ordinal))).ToList())
                    Repository.Remove(key);
        }

        public virtual void CopyResource(MgResourceIdentifier sourceResource, MgResourceIdentifier destResource, bool overwrite)
        {
            Entry source = Find(sourceResource);
            lock (Repository)
            {
                if (!overwrite && Repository.ContainsKey(destResource.ToString()))
                    throw new MgDuplicateResourceException(destResource.ToString());
                var copy = new Entry { Content = source.Content, Header = source.Header, Metadata = source.Metadata };
                foreach (var data in source.Data)
                    copy.Data[data.Key] = data.Value;
                Repository[destResource.ToString()] = copy;
            }
        }

        public virtual void MoveResource(MgResourceIdentifier sourceResource, MgResourceIdentifier destResource, bool overwrite)
        {
            CopyResource(sourceResource, destResource, overwrite);
            DeleteResource(sourceResource);
        }

        /// <summary>Lists the resources under a folder (depth -1: all levels) as a ResourceList
        /// document, a ResourceFolder or ResourceDocument element with its ResourceId each.</summary>
        public virtual MgByteReader EnumerateResources(MgResourceIdentifier resource, int depth, string type)
        {
            string folder = resource.ToString();
            var list = new XElement("ResourceList");
            List<string> ids;
            lock (Repository)
                ids = Repository.Keys.Where(k => k.StartsWith(folder, StringComparison.Ordinal)).OrderBy(k => k, StringComparer.Ordinal).ToList();
            var folders = new SortedSet<string>(StringComparer.Ordinal);
            foreach (string id in ids)
            {
                string relative = id.Substring(folder.Length);
                string[] parts = relative.Split('/');
                for (int i = 0; i < parts.Length - 1; i++)
                    if (depth < 0 || i < depth)
                        folders.Add(folder + string.Join("/", parts, 0, i + 1) + "/");
                if (depth >= 0 && parts.Length - 1 > depth)
                    continue;
                var rid = new MgResourceIdentifier(id);
                if (!string.IsNullOrEmpty(type) && rid.GetResourceType() != type)
                    continue;
                list.Add(new XElement("ResourceDocument", new XElement("ResourceId", id)));
            }
            if (string.IsNullOrEmpty(type) || type == MgResourceType.Folder)
                foreach (string f in folders)
                    list.AddFirst(new XElement("ResourceFolder", new XElement("ResourceId", f)));
            return new MgByteReader(new XDocument(list).ToString(), MgMimeType.Xml);
        }

        public virtual void SetResourceData(MgResourceIdentifier resource, string dataName, string dataType, MgByteReader data)
        {
            Entry entry = Find(resource);
            lock (Repository)
                entry.Data[dataName] = new KeyValuePair<string, byte[]>(dataType, data.Bytes);
        }

        public virtual MgByteReader GetResourceData(MgResourceIdentifier resource, string dataName)
        {
            KeyValuePair<string, byte[]> data;
            if (!Find(resource).Data.TryGetValue(dataName, out data))
                throw new MgResourceDataNotFoundException(resource + " " + dataName);
            return new MgByteReader(data.Value, MgMimeType.Binary);
        }

        public virtual void DeleteResourceData(MgResourceIdentifier resource, string dataName)
        {
            if (!Find(resource).Data.Remove(dataName))
                throw new MgResourceDataNotFoundException(resource + " " + dataName);
        }

        public virtual void RenameResourceData(MgResourceIdentifier resource, string oldDataName, string newDataName, bool overwrite)
        {
            Entry entry = Find(resource);
            KeyValuePair<string, byte[]> data;
            if (!entry.Data.TryGetValue(oldDataName, out data))
                throw new MgResourceDataNotFoundException(resource + " " + oldDataName);
            if (!overwrite && entry.Data.ContainsKey(newDataName))
                throw new MgDuplicateResourceException(resource + " " + newDataName);
            entry.Data.Remove(oldDataName);
            entry.Data[newDataName] = data;
        }

        /// <summary>A ResourceDataList document: Name, Type and Size of each named data item.</summary>
        public virtual MgByteReader EnumerateResourceData(MgResourceIdentifier resource)
        {
            var list = new XElement("ResourceDataList",
                Find(resource).Data.Select(d => new XElement("ResourceData",
                    new XElement("Name", d.Key), new XElement("Type", d.Value.Key), new XElement("Size", d.Value.Value.Length))));
            return new MgByteReader(new XDocument(list).ToString(), MgMimeType.Xml);
        }

        public virtual MgByteReader GetResourceMetadata(MgResourceIdentifier resource)
        {
            return new MgByteReader(Find(resource).Metadata ?? string.Empty, MgMimeType.Xml);
        }

        public virtual void SetResourceMetadata(MgResourceIdentifier resource, MgByteReader content)
        {
            Find(resource).Metadata = content == null ? null : content.ToString();
        }

        public virtual MgByteReader GetResourceHeader(MgResourceIdentifier resource)
        {
            return new MgByteReader(Find(resource).Header ?? string.Empty, MgMimeType.Xml);
        }

        // Repository administration and permissions: the platform's server does these; the stand-in
        // has one repository without owners or packages.
        public virtual void UpdateRepository(MgResourceIdentifier resource, MgByteReader content, MgByteReader header) { throw new NotSupportedException(); }
        public virtual void ApplyResourcePackage(MgByteReader resourcePackage) { throw new NotSupportedException(); }
        public virtual void ChangeResourceOwner(MgResourceIdentifier resource, string owner, bool includeDescendants) { throw new NotSupportedException(); }
        public virtual void InheritPermissionsFrom(MgResourceIdentifier resource) { throw new NotSupportedException(); }
        public virtual MgByteReader GetRepositoryContent(MgResourceIdentifier resource) { throw new NotSupportedException(); }
        public virtual MgByteReader GetRepositoryHeader(MgResourceIdentifier resource) { throw new NotSupportedException(); }
        public virtual MgByteReader EnumerateReferences(MgResourceIdentifier resource) { throw new NotSupportedException(); }
    }
}
