/*
 * Makes a catalog resource of type ResourceType_SchemaResource that carries native schema and
 * connection handles as public IntPtr fields, which this code neither sets nor releases. When a
 * parent exists, the resource builds its type label from the parent's label. Initialization only
 * refreshes through the base class.
 */
using System;
using System.Collections.Generic;
using OSGeo.FDO.Schema;
using OSGeo.FDO.ClientServices;
using Autodesk.Map.Metadata.Common;
using Autodesk.Map.Metadata.Common.Collections;
using Autodesk.Map.Metadata;
using Autodesk.Map.Catalog;
using Autodesk.Map.Catalog.Exceptions;
using OSGeo.FDO.Common;
using Autodesk.Map.Catalog.Resource.Utility;

namespace Autodesk.Map.Catalog.Resource.MapSession
{
    public partial class SchemaResource:Resource, IDisposable, IResourceExtension
    {
        public IntPtr _schema;
        public IntPtr _connection;

        private Metadata.Metadata _metadata = null;

        public SchemaResource(IResourceStorage storage, ResourceURI identifer):base(storage, identifer, ResourceType.ResourceType_SchemaResource)
        {            
        }        

        public override Autodesk.Map.Metadata.Common.Collections.GenericCollection<Autodesk.Map.Metadata.Common.IComposite> Items
        {
            get { return this._items; }
        }

        public virtual Autodesk.Map.Metadata.Metadata MetadataField
        {
            get
            {
                return this._metadata;
            }
            set
            {
                this._metadata = value;
            }
        }

        public override string GetCIPType()
        {
            IComposite parent = base._parent;
            if (parent != null)
            {
                // For a parent whose label is "Map Resource in DWG", this returns "Schema of Map
                // Resource in DWG". The parent must be a Resource, or the cast throws.
                return "Schema of " + ((Resource)parent).GetCIPType();
            }
            return "Schema in DWG";
        }

        public IDictionary<string, object> GetResourceAttributes()
        {
            return
                AutoGenUtil.GetNonSpatialResourceAttributes(this);
        }

        protected override void OnInitialize()
        {
            base.Refresh();
        }

        protected virtual void Dispose(bool disposing)
        {
            // Only the disposing path does any work; Dispose(false) leaves everything as it is.
            if (disposing)
            {
                DisposeManaged();
            }
        }

        public sealed override void Dispose()
        {
            // This method is sealed, so subclasses extend cleanup by overriding Dispose(bool)
            // instead.
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    };
}
