// Stand-in for the map server's site API (Autodesk.MapGuide.Studio.Site): a connection to a site,
// its library's folders, resources and maps, and publishing packages, over the map server
// stand-in's repository (OSGeo.MapGuide). The stand-in's site is this machine: a site URL naming
// another host does not connect.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Xml.Linq;
using OSGeo.MapGuide;

namespace Autodesk.MapGuide.Studio.Site
{
    /// <summary>The types of the resources a site's library holds.</summary>
    public enum ResourceType
    {
        Unknown, FeatureSource, LayerDefinition, MapDefinition, WebLayout, ApplicationDefinition,
        DrawingSource, SymbolDefinition, SymbolLibrary, WatermarkDefinition, PrintLayout, LoadProcedure
    }

    /// <summary>Library paths: "Library://Folder/Sub/" for a folder, "Library://Folder/Name.Type" for a resource.</summary>
    public static class ResourcePath
    {
        public static string Combine(string path, string name)
        {
            return AsFolder(path) + name.Trim('/');
        }

        internal static string AsFolder(string path)
        {
            return path.EndsWith("/") ? path : path + "/";
        }
    }

    public class ProgressEventArgs : EventArgs
    {
        public ProgressEventArgs(int estimatedPercentComplete) { EstimatedPercentComplete = estimatedPercentComplete; }

        public int EstimatedPercentComplete { get; private set; }
    }

    public delegate void ProgressEventHandler(object sender, ProgressEventArgs e);

    /// <summary>
    /// A logged-in connection to a site. The site URL must name this machine (localhost, a loopback
    /// address or the machine's name); the stand-in's site has no accounts, so any user name is let in.
    /// </summary>
    public class SiteConnection
    {
        private readonly MgResourceService resources;

        public SiteConnection(string siteUrl, string userName, string password)
        {
            Uri uri;
            if (!Uri.TryCreate(siteUrl, UriKind.Absolute, out uri))
                throw new UriFormatException(siteUrl);
            // Unlike the real site API, which reaches the site's server over the network, this
            // stub throws a connect-failure WebException for any host other than this machine,
            // before the user name is checked.
            if (!IsThisMachine(uri.Host))
                throw new WebException("Unable to connect to the remote server " + uri.Host, WebExceptionStatus.ConnectFailure);
            if (string.IsNullOrEmpty(userName))
                throw new WebException("The remote server returned an error: (401) Unauthorized.", WebExceptionStatus.ProtocolError);
            SiteUrl = siteUrl;
            UserName = userName;
            var site = new MgSiteConnection();
            site.Open(new MgUserInformation(userName, password));
            resources = (MgResourceService)site.CreateService(MgServiceType.ResourceService);
        }

        private static bool IsThisMachine(string host)
        {
            if (string.Equals(host, "localhost", StringComparison.OrdinalIgnoreCase) || string.Equals(host, Environment.MachineName, StringComparison.OrdinalIgnoreCase))
                return true;
            IPAddress address;
            return IPAddress.TryParse(host, out address) && IPAddress.IsLoopback(address);
        }

        public string SiteUrl { get; private set; }
        public string UserName { get; private set; }

        internal MgResourceService Resources { get { return resources; } }

        /// <summary>Raised while a package is applied.</summary>
        public event ProgressEventHandler Progress;

        public FolderInfo NewFolderInfo(string path) { return new FolderInfo(this, ResourcePath.AsFolder(path)); }

        public MapInfo NewMapInfo(string path) { return new MapInfo(this, path + (path.EndsWith(".MapDefinition") ? "" : ".MapDefinition")); }

        /// <summary>Writes the package's resources and their data into the site's library.</summary>
        public void ApplyPackage(PackageWriter package)
        {
            int done = 0;
            foreach (PackageWriter.Entry entry in package.Entries)
            {
                var id = new MgResourceIdentifier(entry.ResourceId);
                resources.SetResource(id, new MgByteReader(entry.Content, MgMimeType.Xml), null);
                foreach (var data in entry.Data)
                    resources.SetResourceData(id, data.Key, "File", new MgByteSource(data.Value, data.Value.Length).GetReader());
                done++;
                if (Progress != null)
                    Progress(this, new ProgressEventArgs(done * 100 / package.Entries.Count));
            }
        }

        internal IEnumerable<string> Enumerate(string folder, int depth, string elementName)
        {
            XDocument list = XDocument.Parse(resources.EnumerateResources(new MgResourceIdentifier(folder), depth, null).ToString());
            return list.Root.Elements(elementName).Select(e => (string)e.Element("ResourceId")).Where(id => id != folder);
        }
    }

    /// <summary>One folder of the site's library.</summary>
    public class FolderInfo
    {
        private readonly SiteConnection connection;

        internal FolderInfo(SiteConnection connection, string path)
        {
            this.connection = connection;
            Path = path;
        }

        public string Path { get; private set; }

        public string Name { get { return Path.TrimEnd('/').Split('/').Last(); } }

        public bool Exists { get { return connection.Resources.ResourceExists(new MgResourceIdentifier(Path)) || connection.Enumerate(Path, 1, "ResourceDocument").Any() || connection.Enumerate(Path, 1, "ResourceFolder").Any(); } }

        public void Create() { connection.Resources.SetResource(new MgResourceIdentifier(Path), null, null); }

        public void Refresh() { }

        /// <summary>Deletes the folder; one that holds anything is deleted only when recursive.</summary>
        public void Delete(bool recursive)
        {
            if (!recursive && (GetFolders().Length > 0 || GetResources().Length > 0))
                throw new WebException("The remote server returned an error: (559) FolderNotEmpty " + Path, WebExceptionStatus.ProtocolError);
            connection.Resources.DeleteResource(new MgResourceIdentifier(Path));
        }

        /// <summary>Moves the folder and everything under it; the last argument (cascade) is not needed here.</summary>
        public void MoveTo(string newPath, bool overwrite, bool cascade)
        {
            newPath = ResourcePath.AsFolder(newPath);
            if (!overwrite && connection.NewFolderInfo(newPath).Exists)
                throw new WebException("The remote server returned an error: (559) DuplicateResource " + newPath, WebExceptionStatus.ProtocolError);
            foreach (string id in connection.Enumerate(Path, -1, "ResourceDocument").ToList())
                connection.Resources.MoveResource(new MgResourceIdentifier(id), new MgResourceIdentifier(newPath + id.Substring(Path.Length)), true);
            connection.Resources.DeleteResource(new MgResourceIdentifier(Path));
            connection.NewFolderInfo(newPath).Create();
            Path = newPath;
        }

        public FolderInfo[] GetFolders()
        {
            return connection.Enumerate(Path, 1, "ResourceFolder").Select(id => new FolderInfo(connection, id)).ToArray();
        }

        public ResourceInfo[] GetResources()
        {
            return connection.Enumerate(Path, 1, "ResourceDocument").Where(id => !id.EndsWith("/")).Select(id => new ResourceInfo(connection, id)).ToArray();
        }
    }

    /// <summary>One resource of the site's library.</summary>
    public class ResourceInfo
    {
        private readonly SiteConnection connection;

        internal ResourceInfo(SiteConnection connection, string resourceId)
        {
            this.connection = connection;
            ResourceId = resourceId;
        }

        public string ResourceId { get; private set; }

        public string Name { get { return new MgResourceIdentifier(ResourceId).GetName(); } }

        public ResourceType ResourceType
        {
            get
            {
                ResourceType type;
                return Enum.TryParse(new MgResourceIdentifier(ResourceId).GetResourceType(), out type) ? type : ResourceType.Unknown;
            }
        }

        public bool Exists { get { return connection.Resources.ResourceExists(new MgResourceIdentifier(ResourceId)); } }

        public void Delete() { connection.Resources.DeleteResource(new MgResourceIdentifier(ResourceId)); }

        public string GetContent() { return connection.Resources.GetResourceContent(new MgResourceIdentifier(ResourceId)).ToString(); }

        /// <summary>The library's resources whose documents name this one.</summary>
        public ResourceInfo[] GetReferencingResources()
        {
            var found = new List<ResourceInfo>();
            foreach (string id in connection.Enumerate("Library://", -1, "ResourceDocument"))
            {
                if (id == ResourceId || id.EndsWith("/"))
                    continue;
                var other = new ResourceInfo(connection, id);
                string content;
                try { content = other.GetContent(); }
                catch (MgResourceNotFoundException) { continue; }
                if (content.Contains(ResourceId))
                    found.Add(other);
            }
            return found.ToArray();
        }
    }

    /// <summary>A map definition of the site's library.</summary>
    public class MapInfo : ResourceInfo
    {
        internal MapInfo(SiteConnection connection, string resourceId) : base(connection, resourceId) { }
    }

    /// <summary>A publishing package: resources with their documents and data, applied to a site at once.</summary>
    public class PackageWriter
    {
        internal sealed class Entry
        {
            public string ResourceId;
            public string Content;
            public readonly Dictionary<string, byte[]> Data = new Dictionary<string, byte[]>();
        }

        internal readonly List<Entry> Entries = new List<Entry>();

        public void AddResource(string resourceId, string content)
        {
            Entries.RemoveAll(e => e.ResourceId == resourceId);
            Entries.Add(new Entry { ResourceId = resourceId, Content = content });
        }

        public void AddResourceData(string resourceId, string dataName, byte[] data)
        {
            Entries.First(e => e.ResourceId == resourceId).Data[dataName] = data;
        }

        public int Count { get { return Entries.Count; } }
    }
}
