/*
 * Makes a catalog resource of type ResourceType_MapResource, labelled "Map Resource in DWG",
 * paired with an unmanaged 8-byte buffer for an AcDbObjectId that lives as long as the object. The
 * constructor allocates the memory, GetObjectId exposes it by address, and either branch of
 * Dispose(bool) releases it, since both end in FreeObjectId. The other members pass items,
 * metadata and generated non-spatial attributes to the catalog.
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
using System.Runtime.InteropServices;

namespace Autodesk.Map.Catalog.Resource.MapSession
{
    public class MapResource:Resource, IResourceExtension, IDisposable
    {
        private Metadata.Metadata _metadata = null;
        
        internal unsafe MapResource(IResourceStorage storage, ResourceURI identifier):base(storage, identifier, ResourceType.ResourceType_MapResource)
        {            
            // The buffer starts at zero, the empty id, and belongs to this object until
            // FreeObjectId.
            _objectId = (AcDbObjectId*)Marshal.AllocHGlobal(sizeof(long));
            *(long*)_objectId = 0L;
        }        

        private void DisposeManaged()
        {
            FreeObjectId();
        }

        private unsafe void FreeObjectId()
        {
            Marshal.FreeHGlobal((IntPtr)_objectId);
            // Setting the field to null after FreeHGlobal means GetObjectId returns null rather
            // than a released address.
            _objectId = null;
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
            return "Map Resource in DWG";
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

        unsafe internal AcDbObjectId* GetObjectId()
        {
            return _objectId;
        }

        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                DisposeManaged();
            }
            else
            {
                FreeObjectId();
            }
        }

        public sealed override void Dispose()
        {
            Dispose(true);
            // Tells the runtime that no finalization is needed once Dispose(true) has freed the
            // buffer.
            GC.SuppressFinalize(this);
        }

        unsafe private AcDbObjectId* _objectId;
    };
}
