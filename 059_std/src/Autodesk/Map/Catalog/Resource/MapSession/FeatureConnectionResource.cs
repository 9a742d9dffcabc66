/*
 * Catalog resource for a feature connection. It exposes the base item collection and an assignable
 * metadata object. GetResourceAttributes builds its attribute map from AutoGenUtil's non-spatial
 * attribute routine, passing this resource in. Initialization calls Refresh.
 */
using System;
using System.Collections.Generic;

using Autodesk.Map.Metadata;
using Autodesk.Map.Metadata.Common;
using Autodesk.Map.Metadata.Common.Collections;
using Autodesk.Map.Catalog.Resource;
using Autodesk.Map.Catalog.Resource.Utility;

namespace Autodesk.Map.Catalog.Resource.MapSession
{
    /// <summary>
    /// Class definition for FeatureConnectionResource
    /// </summary>
    public partial class FeatureConnectionResource : Resource, IResourceExtension
    {
        internal FeatureConnectionResource(IResourceStorage storage, ResourceURI identifier)
            : base(storage, identifier, ResourceType.FeatureConnectionResource)
        {
            _metadata = null;
        }

        public override GenericCollection<IComposite> Items
        {
            get { return _items; }
        }

		public virtual Metadata.Metadata MetadataField
        {
            get { return _metadata; }
            set { _metadata = value; }
        }

        public IDictionary<string, Object> GetResourceAttributes()
        {
            // The helper receives the whole resource, so the attributes reflect its current state
            // whenever they are requested.
            return AutoGenUtil.GetNonSpatialResourceAttributes(this);
        }

        protected override void OnInitialize()
        {
            Refresh();
        }

        /// <summary>
        /// Pointer-sized native value. It is internal, so other types in this assembly can read or
        /// set it directly.
        /// </summary>
        internal IntPtr _connection;
        private Metadata.Metadata _metadata;
    }
}
