// 058's folder storage (type "Local"), written from its callers (the viewer's folder shortcuts): a connected folder,
// its subfolders and files as resources; each one's metadata kept beside it in a metadata file (the resource's path
// with the metadata extension, one XML document holding the metadata of every standard written).
using System;
using System.Collections.Generic;
using System.IO;
using Autodesk.Map.Catalog.Resource;
using Autodesk.Map.Catalog.Resource.Utility;
using Autodesk.Map.Metadata;

namespace Autodesk.Map.Catalog
{
    /// <summary>
    /// Resources are made on demand: CreateRoot builds the root from the folder parameter, then
    /// GetChildren runs for each listed folder. Metadata lives in a file named after each
    /// resource's path, loaded whole on each access.
    /// </summary>
    public class FileSystemStorage : ResourceStorage
    {
        public const string PROTOCOL = "file";

        /// <summary>A folder or file of the storage.</summary>
        class FileSystemResource : Resource.Resource
        {
            /// <summary>
            /// The URI path is the local path with backslashes turned to slashes, so
            /// C:\Data\roads.shp becomes C:/Data/roads.shp. The untouched path stays as the local
            /// path.
            /// </summary>
            public FileSystemResource(IResourceStorage storage, string path, ResourceType type)
                : base(storage, new ResourceURI(PROTOCOL, string.Empty, path.Replace('\\', '/'), path), type)
            {
            }

            /// <summary>
            /// Every type but FileResource counts as a folder, the root included.
            /// </summary>
            bool IsFolder { get { return Type != ResourceType.FileResource; } }

            public override bool HasChildren
            {
                // Before its children are built, a folder asks the disk. A folder holding only
                // metadata files reports none, and files never have children.
                get { return IsInitialized ? base.HasChildren : IsFolder && Entries(Identifer.LocalPath).Count > 0; }
            }

            public override bool IsAvailable
            {
                get { return IsFolder ? Directory.Exists(Identifer.LocalPath) : File.Exists(Identifer.LocalPath); }
            }

            public override string GetCIPType()
            {
                return IsFolder ? "Folder" : base.GetCIPType();
            }
        }

        public override string Type { get { return "Local"; } }

        /// <summary>The folder's entries without the metadata files, folders first, each in name order.</summary>
        static List<string> Entries(string folder)
        {
            List<string> entries = new List<string>();
            // A folder that no longer exists yields an empty list rather than throwing.
            if (!Directory.Exists(folder)) return entries;
            string[] folders = Directory.GetDirectories(folder);
            string[] files = Directory.GetFiles(folder);
            // The order ignores case: a.txt, B.txt, c.txt.
            Array.Sort(folders, StringComparer.OrdinalIgnoreCase);
            Array.Sort(files, StringComparer.OrdinalIgnoreCase);
            entries.AddRange(folders);
            foreach (string file in files)
                if (!file.EndsWith(MetadataConstants.METADATA_FILE_EXTENSION, StringComparison.OrdinalIgnoreCase)) entries.Add(file);
            return entries;
        }

        protected override Resource.Resource CreateRoot()
        {
            string folder;
            // There is no root when there are no parameters, no folder key, or no such folder.
            if (Parameters == null || !Parameters.TryGetValue("folder", out folder) || !Directory.Exists(folder)) return null;
            // A relative folder becomes absolute, so every child URI and metadata file name is
            // absolute too, and the display shows that full path.
            folder = Path.GetFullPath(folder);
            return new FileSystemResource(this, folder, ResourceType.ResourceStorageResource) { DisplayName = folder };
        }

        protected override IEnumerable<Resource.Resource> GetChildren(Resource.Resource parent)
        {
            foreach (string entry in Entries(parent.Identifer.LocalPath))
                yield return new FileSystemResource(this, entry, Directory.Exists(entry) ? ResourceType.FolderResource : ResourceType.FileResource);
        }

        static string MetadataFile(ResourceURI uri)
        {
            // The extension is appended to the whole path, so roads.shp keeps its own extension
            // inside the metadata file name. A folder's metadata file sits beside the folder, not
            // inside it.
            return uri.LocalPath + MetadataConstants.METADATA_FILE_EXTENSION;
        }

        public override Metadata.Metadata GetResourceMetadata(ResourceURI uri, string standard, ResourceType type)
        {
            // Each call loads the file afresh and picks out one standard.
            return MetadataStorage.Load(MetadataFile(uri)).GetMetadata(standard);
        }

        public override void SetResourceMetadata(ResourceURI uri, Metadata.Metadata metadata, ResourceType type)
        {
            // Loading before saving keeps the other standards already in the file alongside the
            // one written.
            MetadataStorage storage = MetadataStorage.Load(MetadataFile(uri));
            storage.SetMetadata(metadata);
            storage.Save(MetadataFile(uri));
        }

        protected override IEnumerable<string> KeptStandards(Resource.Resource resource)
        {
            return MetadataStorage.Load(MetadataFile(resource.Identifer)).Standards;
        }

        /// <summary>The values the metadata takes from a file: its name, form, format, size, address and environment.</summary>
        public override IDictionary<string, object> GetResourceAttributes(Resource.Resource resource)
        {
            string path = resource.Identifer.LocalPath;
            Dictionary<string, object> attributes = new Dictionary<string, object>();
            attributes[MetadataConstants.AUTOSYNC_TITLE] = resource.DisplayName;
            attributes[MetadataConstants.AUTOSYNC_ONLINE_LINKAGE] = AutoGenUtil.GetOnlineLinkFromFile(path);
            attributes[MetadataConstants.AUTOSYNC_NATIVE_DATASET_ENVIRONMENT] = AutoGenUtil.GetNativeEnvironment();
            attributes[MetadataConstants.AUTOSYNC_METADATA_DATE] = DateTime.Now.ToString("yyyyMMdd");
            // Format, form and size are added only for file resources still on disk. Folders and
            // vanished files get just the four common values.
            if (resource.Type == ResourceType.FileResource && File.Exists(path))
            {
                attributes[MetadataConstants.AUTOSYNC_GEOSPATIAL_DATA_PRESENTATION_FORM] = AutoGenUtil.GetPresentationFormFromFile(path);
                attributes[MetadataConstants.AUTOSYNC_FORMAT_NAME] = AutoGenUtil.GetFormatNameFromFile(path);
                attributes[MetadataConstants.AUTOSYNC_TRANSFER_SIZE] = AutoGenUtil.GetFileSize(path);
            }
            return attributes;
        }
    }
}
