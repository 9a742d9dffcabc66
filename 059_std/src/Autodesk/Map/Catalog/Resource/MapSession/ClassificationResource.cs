/*
 * Leaf catalog resource for one object class. It always reports no children and takes its display
 * name from the identifier's path through Util. It also holds a metadata object that callers
 * assign and read back. Initialization calls Refresh, which is empty here, so Items returns the
 * base class's item collection unchanged.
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
    /// Classification resource under "Object Classes" folder
    /// </summary>
    public class ClassificationResource : Resource, IResourceExtension
    {
        internal ClassificationResource(IResourceStorage storage, ResourceURI identifier)
            : base(storage, identifier, ResourceType.ClassificationResource)
        {
            // Metadata stays null until a caller assigns it through MetadataField.
            _metadata = null;
        }

        public override string DisplayName
        {
            get { return Util.GetDisplayNameFromPath(_identifer.Path); }
        }

		public override bool HasChildren
        {
            // The attribute marshals the result as a single byte when the getter is reached
            // through interop.
            [return: MarshalAs(UnmanagedType.U1)]
            get { return false; }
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

        /// <summary>
        /// Empty and virtual, so initialization adds no items unless a subclass overrides it.
        /// </summary>
        public virtual void Refresh()
        {
        }

        public override string GetCIPType()
        {
            return "Object class in DWG";
        }

        protected override void OnInitialize()
        {
            Refresh();
        }

        private Metadata.Metadata _metadata;
    }
}
