/*
 * Makes a catalog resource of type ResourceType_LayerResource, labelled "Layer in DWG", that owns
 * one block of unmanaged memory holding an AcDbObjectId. The constructor allocates the block and
 * zeroes it, GetObjectId lends its address to internal callers, and Dispose frees it. Items,
 * metadata and the AutoGenUtil attribute dictionary are exposed to the catalog, and initialization
 * only refreshes through the base class.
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
using System.Diagnostics.CodeAnalysis;

namespace Autodesk.Map.Catalog.Resource.MapSession
{
    public class LayerResource:Resource, IResourceExtension, IDisposable
    {
        private Metadata.Metadata _metadata = null;

        internal unsafe LayerResource(IResourceStorage storage, ResourceURI identifier):base(storage, identifier, ResourceType.ResourceType_LayerResource)
        {            
            // Allocates sizeof(long), 8 bytes, and writes zero, so the id reads as empty until
            // internal code fills it through the pointer from GetObjectId.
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
            // Clearing the field after the free keeps it from pointing at released memory.
            _objectId = null;
        }

        /// <summary>
        /// This setter hides the base Type and has no getter, so internal code can change the type
        /// that the constructor fixed.
        /// </summary>
        internal new ResourceType Type
        {
            set { base._type = value; }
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
            return "Layer in DWG";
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
            // Hands out the field itself, so any write through it lands in this instance's buffer.
            // The pointer is null after disposal.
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
            GC.SuppressFinalize(this);
        }

        unsafe private AcDbObjectId* _objectId;
    };
}
