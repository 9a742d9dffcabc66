// Stand-in for the map server web tier's runtime layer (MgLayer): a layer of a layer definition that a
// page adds to a session map, its features read and written through the feature service.
using System;
using System.Linq;

namespace OSGeo.MapGuide
{
    public partial class MgLayer : MgLayerBase
    {
        private bool visible = true, displayInLegend = true;
        private string legendLabel = string.Empty;

        public MgLayer(MgResourceIdentifier layerDefinition, MgResourceService resourceService)
            : base(layerDefinition, resourceService)
        {
        }

        public override void SetVisible(bool bVisible) { visible = bVisible; }
        public override bool IsVisible() { return visible; }
        public void SetSelectable(bool selectable) { Selectable = selectable; }
        public void SetLegendLabel(string label) { legendLabel = label; }
        public void SetDisplayInLegend(bool display) { displayInLegend = display; }
        public override bool GetExpandInLegend() { return false; }
        public override void ForceRefresh() { }

        public override void SetLayerDefinition(MgResourceIdentifier layerDefinition, MgResourceService resourceService)
        {
            this.layerDefinition = layerDefinition;
        }

        public override MgClassDefinition GetClassDefinition()
        {
            throw new NotSupportedException("The class definition of a session layer is not kept.");
        }

        public override MgFeatureReader SelectFeatures(MgFeatureQueryOptions options)
        {
            return new MgFeatureService().SelectFeatures(new MgResourceIdentifier(featureSourceId), featureClassName, options);
        }

        public override MgDataReader SelectAggregate(MgFeatureAggregateOptions options)
        {
            throw new NotSupportedException("Aggregates of a session layer are not kept.");
        }

        public override MgPropertyCollection UpdateFeatures(MgFeatureCommandCollection commands)
        {
            return new MgFeatureService().UpdateFeatures(new MgResourceIdentifier(featureSourceId), commands, false);
        }
    }
}
