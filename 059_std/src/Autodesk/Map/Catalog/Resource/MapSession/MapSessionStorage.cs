/*
 * Serves the open drawing's map session as a catalog tree and keeps metadata for its resources.
 * CreateRoot binds the storage to the current drawing's database, which every later call depends
 * on. GetChildren expands on demand. The feature-resources folder opens one data-store connection
 * per connection of the active project, pins it with a GCHandle and gives the handle's pointer to
 * its child. Schema children reuse that pointer, and FdoUtil reads structure through it.
 * OnDisconnected frees those handles and closes the connections. Metadata lives in a per-database
 * dictionary keyed by full path, so it lasts as long as the Database object does.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Gis.Map.Connection;
using Autodesk.Gis.Map.Workspace;
using Autodesk.Map.Catalog.Resource.Utility;
using Autodesk.Map.Metadata;
using OSGeo.FDO.ClientServices;
using OSGeo.FDO.Connections;

namespace Autodesk.Map.Catalog.Resource.MapSession
{
    /// <summary>
    /// The catalog storage of the current drawing's map session (type "MapSession"): the session resource of the working
    /// drawing with its two folders; under "Feature Resources" the feature connections of the drawing's map project,
    /// each with the schemas of its data store and their feature classes. The metadata of its resources is kept with the
    /// drawing while it is open.
    /// </summary>
    public class MapSessionStorage : ResourceStorage
    {
        /// <summary>
        /// Static and weakly keyed: every storage on the same Database shares one dictionary, and
        /// the entry lives only while that Database object is reachable.
        /// </summary>
        static readonly ConditionalWeakTable<Database, Dictionary<string, MetadataStorage>> DrawingMetadata = new ConditionalWeakTable<Database, Dictionary<string, MetadataStorage>>();

        public const string PROTOCOL = "MapSession";

        /// <summary>
        /// Set only by CreateRoot, so the root must be created before children, metadata or
        /// attributes are asked for; a null database makes Kept fail.
        /// </summary>
        Database _database;
        /// <summary>
        /// Kept in step with _handles: each connection opened in GetChildren adds one entry to each
        /// list.
        /// </summary>
        readonly List<IConnection> _connections = new List<IConnection>();
        /// <summary>
        /// The handles keep the connections reachable while resources hold only an IntPtr to them.
        /// </summary>
        readonly List<GCHandle> _handles = new List<GCHandle>();

        public override string Type { get { return "MapSession"; } }

        protected override Resource CreateRoot()
        {
            _database = MapSessionUtility.GetDb();
            // No current drawing gives no root, and so an empty tree.
            if (_database == null) return null;
            // A null file name becomes an empty host and local path instead of failing.
            string file = _database.Filename ?? string.Empty;
            // The path starts empty, so first-level children get just their own name as path.
            return new MapSessionResource(this, new ResourceURI(PROTOCOL, file, string.Empty, file));
        }

        protected override void OnDisconnected()
        {
            // Handles are freed and connections closed together; clearing both lists keeps a
            // second disconnect from freeing them again.
            foreach (GCHandle handle in _handles) handle.Free();
            foreach (IConnection connection in _connections) connection.Close();
            _handles.Clear();
            _connections.Clear();
        }

        /// <summary>
        /// Builds a child URI under the parent. For example, path "" and name "Roads" gives
        /// "Roads", then "Roads" and "S1" gives "Roads/S1"; protocol, host and local path are
        /// carried over unchanged.
        /// </summary>
        ResourceURI Child(Resource parent, string name)
        {
            ResourceURI uri = parent.Identifer;
            return new ResourceURI(uri.Protocol, uri.Host, uri.Path.Length == 0 ? name : uri.Path + "/" + name, uri.LocalPath);
        }

        protected override IEnumerable<Resource> GetChildren(Resource parent)
        {
            List<Resource> children = new List<Resource>();
            if (parent is FeatureSourceResource)
            {
                // Each expansion of the folder opens a new connection per project connection. If
                // one fails to open, the loop stops, but those already opened stay listed and are
                // closed on disconnect.
                foreach (FdoConnection data in new AECSession(_database).MapApplication.ActiveProject.Connections)
                {
                    IConnection connection = FeatureAccessManager.GetConnectionManager().CreateConnection(data.GetProviderName());
                    connection.ConnectionString = data.GetConnectionString();
                    connection.Open();
                    _connections.Add(connection);
                    // A normal handle roots the connection; ToIntPtr turns it into the pointer
                    // that FdoUtil and AutoGenUtil take.
                    GCHandle handle = GCHandle.Alloc(connection);
                    _handles.Add(handle);
                    FeatureConnectionResource resource = new FeatureConnectionResource(this, Child(parent, data.Name));
                    resource._connection = GCHandle.ToIntPtr(handle);
                    children.Add(resource);
                }
            }
            else if (parent is FeatureConnectionResource)
            {
                // Schemas reuse the parent's pointer, so no new connection is opened below the
                // folder level.
                IntPtr connection = ((FeatureConnectionResource)parent)._connection;
                foreach (string schema in FdoUtil.GetStructure(connection).Keys)
                {
                    SchemaResource resource = new SchemaResource(this, Child(parent, schema));
                    resource._connection = connection;
                    children.Add(resource);
                }
            }
            else if (parent is SchemaResource)
            {
                SchemaResource schema = (SchemaResource)parent;
                // The schema's DisplayName is the key into the structure read again here; a name
                // not found in it throws.
                foreach (string className in FdoUtil.GetStructure(schema._connection)[schema.DisplayName])
                    children.Add(new Resource(this, Child(parent, className), ResourceType.FeatureClassResource));
            }
            return children;
        }

        /// <summary>
        /// The dictionary is created on first use for this database.
        /// </summary>
        Dictionary<string, MetadataStorage> Kept { get { return DrawingMetadata.GetOrCreateValue(_database); } }

        MetadataStorage Storage(ResourceURI uri)
        {
            MetadataStorage storage;
            // A storage is created only when metadata is written, never on a read.
            if (!Kept.TryGetValue(uri.FullPath, out storage)) Kept[uri.FullPath] = storage = new MetadataStorage();
            return storage;
        }

        public override Metadata.Metadata GetResourceMetadata(ResourceURI uri, string standard, ResourceType type)
        {
            MetadataStorage storage;
            // Reads don't create entries; a resource with nothing kept yields null.
            return Kept.TryGetValue(uri.FullPath, out storage) ? storage.GetMetadata(standard) : null;
        }

        public override void SetResourceMetadata(ResourceURI uri, Metadata.Metadata metadata, ResourceType type)
        {
            Storage(uri).SetMetadata(metadata);
        }

        protected override IEnumerable<string> KeptStandards(Resource resource)
        {
            MetadataStorage storage;
            // With nothing kept, there are no standards rather than null.
            return Kept.TryGetValue(resource.Identifer.FullPath, out storage) ? storage.Standards : new string[0];
        }

        /// <summary>
        /// The values the metadata takes from the resource: its title and environment, and for a feature connection or
        /// class its spatial data organization and its entities and attributes, read from the data store.
        /// </summary>
        public override IDictionary<string, object> GetResourceAttributes(Resource resource)
        {
            Dictionary<string, object> attributes = new Dictionary<string, object>();
            attributes[MetadataConstants.AUTOSYNC_TITLE] = resource.DisplayName;
            attributes[MetadataConstants.AUTOSYNC_NATIVE_DATASET_ENVIRONMENT] = AutoGenUtil.GetNativeEnvironment();
            // Eight digits: year, month, day.
            attributes[MetadataConstants.AUTOSYNC_METADATA_DATE] = DateTime.Now.ToString("yyyyMMdd");
            // A link is added only when the drawing's file exists on disk.
            if (_database.Filename != null && File.Exists(_database.Filename))
                attributes[MetadataConstants.AUTOSYNC_ONLINE_LINKAGE] = AutoGenUtil.GetOnlineLinkFromFile(_database.Filename);
            FeatureConnectionResource connection = resource as FeatureConnectionResource;
            if (connection != null)
            {
                // A connection resource is read through its own pinned pointer.
                attributes[MetadataConstants.AUTOSYNC_SPATIAL_DATA_ORGANIZATION] = AutoGenUtil.GetSpatialDataOrganizationFromVectorConnection(connection._connection);
                attributes[MetadataConstants.AUTOSYNC_ENTITY_AND_ATTRIBUTE] = AutoGenUtil.GetEntityFromConnection(connection._connection);
            }
            SchemaResource schema = resource.Parent as SchemaResource;
            // Feature classes have no pointer of their own, so their parent schema's pointer,
            // schema name and class name are used. This branch and the connection branch never
            // both apply.
            if (resource.Type == ResourceType.FeatureClassResource && schema != null)
            {
                attributes[MetadataConstants.AUTOSYNC_SPATIAL_DATA_ORGANIZATION] = AutoGenUtil.GetSpatialDataOrganizationFromVectorFeatureClass(schema._connection, schema.DisplayName, resource.DisplayName);
                attributes[MetadataConstants.AUTOSYNC_ENTITY_AND_ATTRIBUTE] = AutoGenUtil.GetEntityFromFeatureClass(schema._connection, schema.DisplayName, resource.DisplayName);
            }
            return attributes;
        }
    }
}
