namespace Autodesk.Map.Catalog.Resource.MapSession
{
    public partial class FeatureConnectionResource
    {
        /// <summary>A connection is offered for expanding until its schemas are read, then when it has some.</summary>
        public override bool HasChildren { get { return !IsInitialized || base.HasChildren; } }
    }
}
