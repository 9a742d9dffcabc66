// Stand-in for the map server platform API: resource identifiers and the resource service over an
// in-memory library (resource content, metadata and named data, enumerated by folder) and a session
// repository on disk (one file per resource), which every application domain and process on the temporary
// folder reaches, as every client of a server reaches its sessions.
using System;
using System.Collections.Generic;
using System.IO;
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
        public const string Map = "Map";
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

    /// <summary>A resource path: <c>Library://Folder/Name.Type</c> or <c>Session:id//Name.Type</c>, or a folder <c>Library://Folder/</c>.</summary>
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
            if (scheme <= 0)
                throw new MgInvalidRepositoryTypeException(resource);
            repositoryType = resource.Substring(0, scheme);
            string rest;
            if (repositoryType == MgRepositoryType.Session)
            {
                int slashes = resource.IndexOf("//", scheme + 1, StringComparison.Ordinal);
                if (slashes <= scheme + 1)
                    throw new MgInvalidRepositoryTypeException(resource);
                repositoryName = resource.Substring(scheme + 1, slashes - scheme - 1);
                rest = resource.Substring(slashes + 2);
            }
            else if (resource.Length < scheme + 3 || resource.Substring(scheme, 3) != "://")
                throw new MgInvalidRepositoryTypeException(resource);
            else
                rest = resource.Substring(scheme + 3);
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
            var sb = new StringBuilder(repositoryType);
            if (repositoryType == MgRepositoryType.Session)
                sb.Append(':').Append(repositoryName).Append("//");
            else
                sb.Append("://");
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

            public XElement ToXml()
            {
                return new XElement("Entry", new XElement("Content", Content), new XElement("Header", Header), new XElement("Metadata", Metadata),
                    Data.Select(d => new XElement("Data", new XAttribute("Name", d.Key), new XAttribute("Type", d.Value.Key), Convert.ToBase64String(d.Value.Value))));
            }

            public static Entry FromXml(XElement e)
            {
                var entry = new Entry { Content = Text(e, "Content"), Header = Text(e, "Header"), Metadata = Text(e, "Metadata") };
                foreach (XElement d in e.Elements("Data"))
                    entry.Data[(string)d.Attribute("Name")] = new KeyValuePair<string, byte[]>((string)d.Attribute("Type"), Convert.FromBase64String(d.Value));
                return entry;
            }

            private static string Text(XElement e, string name)
            {
                XElement child = e.Element(name);
                return child == null || child.IsEmpty ? null : child.Value;
            }
        }

        private static readonly Dictionary<string, Entry> Repository = new Dictionary<string, Entry>(StringComparer.Ordinal);

        /// <summary>The session repository: a folder of the temporary folder, a file per resource named by its id.</summary>
        internal static readonly string SessionFolder = Path.Combine(Path.GetTempPath(), "mgsession");

        protected MgResourceService(IntPtr cPtr, bool cMemoryOwn) : base(cPtr, cMemoryOwn) { }
        protected internal MgResourceService() { }

        private static bool InSession(string id)
        {
            return id.StartsWith(MgRepositoryType.Session + ":", StringComparison.Ordinal);
        }

        private static string FileOf(string id)
        {
            return Path.Combine(SessionFolder, Uri.EscapeDataString(id));
        }

        private static Entry Get(string id)
        {
            Entry entry;
            lock (Repository)
            {
                if (!InSession(id))
                    return Repository.TryGetValue(id, out entry) ? entry : null;
                string file = FileOf(id);
                return File.Exists(file) ? Entry.FromXml(XElement.Load(file)) : null;
            }
        }

        private static void Put(string id, Entry entry)
        {
            lock (Repository)
            {
                if (!InSession(id))
                {
                    Repository[id] = entry;
                    return;
                }
                // Written beside and renamed, so a domain reading it meanwhile reads the old or the new file whole.
                Directory.CreateDirectory(SessionFolder);
                string file = FileOf(id), temporary = Path.Combine(SessionFolder, "~" + Guid.NewGuid().ToString("N"));
                entry.ToXml().Save(temporary);
                if (File.Exists(file))
                    File.Replace(temporary, file, null);
                else
                    File.Move(temporary, file);
            }
        }

        private static List<string> Ids()
        {
            lock (Repository)
            {
                var ids = Repository.Keys.ToList();
                if (Directory.Exists(SessionFolder))
                    ids.AddRange(Directory.GetFiles(SessionFolder).Select(Path.GetFileName).Where(f => f[0] != '~').Select(Uri.UnescapeDataString));
                return ids;
            }
        }

        private static void Remove(string id)
        {
            lock (Repository)
                if (!InSession(id))
                    Repository.Remove(id);
                else
                    File.Delete(FileOf(id));
        }

        private static Entry Find(MgResourceIdentifier resource)
        {
            Entry entry = Get(resource.ToString());
            if (entry == null)
                throw new MgResourceNotFoundException(resource.ToString());
            return entry;
        }

        public virtual bool ResourceExists(MgResourceIdentifier resource)
        {
            return Get(resource.ToString()) != null;
        }

        public virtual void SetResource(MgResourceIdentifier resource, MgByteReader content, MgByteReader header)
        {
            lock (Repository)
            {
                Entry entry = Get(resource.ToString()) ?? new Entry();
                // A document ends at a NUL character, as the server reads it (callers send a buffer one byte longer than its text).
                if (content != null)
                    entry.Content = content.ToString().TrimEnd('\0');
                if (header != null)
                    entry.Header = header.ToString();
                Put(resource.ToString(), entry);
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
                foreach (string key in Ids().Where(k => k == id || (resource.IsFolder() && k.StartsWith(id, StringComparison.Ordinal))).ToList())
                    Remove(key);
        }

        public virtual void CopyResource(MgResourceIdentifier sourceResource, MgResourceIdentifier destResource, bool overwrite)
        {
            Entry source = Find(sourceResource);
            lock (Repository)
            {
                if (!overwrite && Get(destResource.ToString()) != null)
                    throw new MgDuplicateResourceException(destResource.ToString());
                var copy = new Entry { Content = source.Content, Header = source.Header, Metadata = source.Metadata };
                foreach (var data in source.Data)
                    copy.Data[data.Key] = data.Value;
                Put(destResource.ToString(), copy);
            }
        }

        public virtual void MoveResource(MgResourceIdentifier sourceResource, MgResourceIdentifier destResource, bool overwrite)
        {
            CopyResource(sourceResource, destResource, overwrite);
            DeleteResource(sourceResource);
        }

        /// <summary>Lists the resources under a folder as a ResourceList document, a ResourceFolder or
        /// ResourceDocument element with its ResourceId each. Depth as the callers count it: 1 the folder's
        /// documents and folders, n down to the n-th level, -1 all levels; 0 the folder's own documents.</summary>
        public virtual MgByteReader EnumerateResources(MgResourceIdentifier resource, int depth, string type)
        {
            string folder = resource.ToString();
            var list = new XElement("ResourceList");
            List<string> ids = Ids().Where(k => k.StartsWith(folder, StringComparison.Ordinal)).OrderBy(k => k, StringComparer.Ordinal).ToList();
            var folders = new SortedSet<string>(StringComparer.Ordinal);
            foreach (string id in ids)
            {
                string relative = id.Substring(folder.Length);
                string[] parts = relative.Split('/');
                for (int i = 0; i < parts.Length - 1; i++)
                    if (depth < 0 || i < depth)
                        folders.Add(folder + string.Join("/", parts, 0, i + 1) + "/");
                if (depth >= 0 && parts.Length > Math.Max(depth, 1))
                    continue;
                var rid = new MgResourceIdentifier(id);
                if (!string.IsNullOrEmpty(type) && rid.GetResourceType() != type)
                    continue;
                // Each ResourceDocument and ResourceFolder element here holds only its ResourceId,
                // unlike the map server's ResourceList, where each element also carries its depth,
                // owner, created and modified dates and a header.
                list.Add(new XElement("ResourceDocument", new XElement("ResourceId", id)));
            }
            if (string.IsNullOrEmpty(type) || type == MgResourceType.Folder)
                foreach (string f in folders)
                    list.AddFirst(new XElement("ResourceFolder", new XElement("ResourceId", f)));
            return new MgByteReader(new XDocument(list).ToString(), MgMimeType.Xml);
        }

        public virtual void SetResourceData(MgResourceIdentifier resource, string dataName, string dataType, MgByteReader data)
        {
            lock (Repository)
            {
                Entry entry = Find(resource);
                entry.Data[dataName] = new KeyValuePair<string, byte[]>(dataType, data.Bytes);
                Put(resource.ToString(), entry);
            }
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
            lock (Repository)
            {
                Entry entry = Find(resource);
                if (!entry.Data.Remove(dataName))
                    throw new MgResourceDataNotFoundException(resource + " " + dataName);
                Put(resource.ToString(), entry);
            }
        }

        public virtual void RenameResourceData(MgResourceIdentifier resource, string oldDataName, string newDataName, bool overwrite)
        {
            lock (Repository)
            {
                Entry entry = Find(resource);
                KeyValuePair<string, byte[]> data;
                if (!entry.Data.TryGetValue(oldDataName, out data))
                    throw new MgResourceDataNotFoundException(resource + " " + oldDataName);
                if (!overwrite && entry.Data.ContainsKey(newDataName))
                    throw new MgDuplicateResourceException(resource + " " + newDataName);
                entry.Data.Remove(oldDataName);
                entry.Data[newDataName] = data;
                Put(resource.ToString(), entry);
            }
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
            lock (Repository)
            {
                Entry entry = Find(resource);
                entry.Metadata = content == null ? null : content.ToString();
                Put(resource.ToString(), entry);
            }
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
