/*
 * Folder resource that groups object class resources. Its display name is fixed and does not
 * depend on its identifier. It holds an optional metadata object and exposes the base class's item
 * collection. OnInitialize hands the work to Refresh.
 */
using System;

using Autodesk.Map.Metadata;
using Autodesk.Map.Metadata.Common;
using Autodesk.Map.Metadata.Common.Collections;
using Autodesk.Map.Catalog.Resource;

namespace Autodesk.Map.Catalog.Resource.MapSession
{
    /// <summary>
    /// Resource definition of "Object Class Set" folder, which includes all classification resource
    /// </summary>
    public partial class ClassificationSetResource : Resource, IResourceExtension
    {
        internal ClassificationSetResource(IResourceStorage storage, ResourceURI identifier)
            : base(storage, identifier, ResourceType.ClassificationSetResource)
        {
            // Metadata starts out null and is only set through MetadataField.
            _metadata = null;
        }

        public override string DisplayName
        {
            get
            {
                // Every instance shows this same label. MapSessionResource relies on it and leaves
                // the folder's name unset when it builds one.
                return ConstantValue.OBJECTCLASSES;
            }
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

        public override string GetCIPType()
        {
            return "Object class set in DWG";
        }

        protected override void OnInitialize()
        {
            Refresh();
        }

        private Metadata.Metadata _metadata;
    }
}
