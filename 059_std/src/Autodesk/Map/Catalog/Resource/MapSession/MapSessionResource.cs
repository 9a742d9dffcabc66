/*
 * Root catalog node for one DWG map session. Refresh rebuilds its children: a feature resources
 * folder and an object class set folder. Both are linked back to this node as their parent, and
 * the class set folder is also kept in a field. HasChildren is always true, even when Refresh
 * finds the storage not ready and leaves Items empty. The display name comes from the identifier's
 * host: a temporary session, or one with no host, shows an empty name.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;

using Autodesk.Map.Metadata;
using Autodesk.Map.Metadata.Common;
using Autodesk.Map.Metadata.Common.Collections;
using Autodesk.Map.Catalog.Resource;

namespace Autodesk.Map.Catalog.Resource.MapSession
{
    /// <summary>
    /// Resource definition for parent resource - MapSessionResource which includes two representative folders: Feature Resources and Object Classes
    /// </summary>
    public class MapSessionResource : Resource, IResourceExtension
    {
        internal MapSessionResource(IResourceStorage storage, ResourceURI identifier)
            : base(storage, identifier, ResourceType.MapSessionResource)
        {
            _metadata = null;
        }

		public override bool HasChildren
        {
            // The attribute marshals the bool as one byte for interop callers.
            [return: MarshalAs(UnmanagedType.U1)]
            get { return true; }
        }

        public override GenericCollection<IComposite> Items
        {
            get { return _items; }
        }

		public override Metadata.Common.IComposite Parent
		{
			get { return base.Parent; }
		}

		public virtual Metadata.Metadata MetadataField
        {
            get { return _metadata; }
            set { _metadata = value; }
        }

        public virtual void Refresh()
        {
            // Clearing first means repeated refreshes replace the two folders instead of adding
            // duplicates.
            _items.Clear();
            // If the storage is in any other state, the node keeps an empty item list.
            if (ResourceStorageState.OkToGetAllItems == _storage.State)
            {
                // The child URI keeps this session's protocol, host and local path and swaps in
                // the fixed folder name, so each child is addressed under the same session.
                ResourceURI featureresources = new ResourceURI(_identifer.Protocol, _identifer.Host, ConstantValue.FEATURERESOURCES, _identifer.LocalPath);
                FeatureSourceResource featuresourceFolder = new FeatureSourceResource(_storage, featureresources);
                featuresourceFolder.DisplayName = ConstantValue.FEATURERESOURCES;
                // Only the feature source folder gets its display name set here. The
                // class set folder supplies its own fixed name.
                featuresourceFolder.Parent = this;
                _items.Add(featuresourceFolder);

                ResourceURI objectclasses = new ResourceURI(_identifer.Protocol, _identifer.Host, ConstantValue.OBJECTCLASSES, _identifer.LocalPath);
                ClassificationSetResource classificationSetFolder = new ClassificationSetResource(_storage, objectclasses);
                classificationSetFolder.Parent = this;
                // Stored so the current class set folder can be reached without searching _items;
                // each refresh replaces it.
                _classificationSet = classificationSetFolder;
                _items.Add(classificationSetFolder);
            }
        }

        public override string DisplayName
        {
            get
            {
                // An empty host gives an empty name, and so does a host containing ".tmp".
                // Otherwise only the final path part is used: a host of C:\maps\site.dwg shows as
                // site.dwg.
                if (String.Compare(_identifer.Host, string.Empty) != 0)
                {
                    if (_identifer.Host.Contains(".tmp")) //temp mapsession
                        return string.Empty;
                    else
                        return new FileInfo(_identifer.Host).Name;
                }
                else
                    return string.Empty;
            }
        }

        public override string GetCIPType()
        {
            return "DWG";
        }

        protected override void OnInitialize()
        {
            Refresh();
        }

        private GenericCollection<FeatureConnectionResource> _featureConnections;
        private GenericCollection<MapResource> _maps;
        private Metadata.Metadata _metadata;
        private ClassificationSetResource _classificationSet;
    }
}
