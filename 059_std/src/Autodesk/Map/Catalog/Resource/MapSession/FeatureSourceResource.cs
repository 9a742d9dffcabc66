using Autodesk.Map.Metadata.Common;

namespace Autodesk.Map.Catalog.Resource.MapSession
{
    /// <summary>
    /// The map session's "Feature Resources" folder: its children are the feature connections of the drawing, which the
    /// map-session storage reads.
    /// </summary>
    public class FeatureSourceResource : Resource, IResourceExtension
    {
        internal FeatureSourceResource(IResourceStorage storage, ResourceURI identifier)
            : base(storage, identifier, ResourceType.FeatureResources)
        {
        }

        public virtual Metadata.Metadata MetadataField { get; set; }

        /// <summary>The folder is offered for expanding even before its connections are read.</summary>
        public override bool HasChildren { get { return !IsInitialized || base.HasChildren; } }

        public override string GetCIPType()
        {
            return "Feature resources in DWG";
        }
    }
}
