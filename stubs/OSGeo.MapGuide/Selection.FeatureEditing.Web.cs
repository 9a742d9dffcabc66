// Stand-in for the map server's selection (OSGeo.MapGuide MgSelectionBase): a 64-bit feature id, as the
// web site's feature editing updater (158) selects the feature it updates.
namespace OSGeo.MapGuide
{
    public partial class MgSelectionBase
    {
        /// <summary>Selects the feature of the id; an id past the 32-bit range overflows the selection's id list.</summary>
        public virtual void AddFeatureIdInt64(MgLayerBase layer, string className, long identifier)
        {
            AddFeatureIdInt32(layer, className, checked((int)identifier));
        }
    }
}
