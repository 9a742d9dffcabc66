// Stand-in for the map server web tier's runtime layer (MgLayer): a layer of a layer definition that a
// page adds to a session map, its features read and written through the feature service; kept with
// the map in the session repository, with its id.
using System;
using System.Linq;
using System.Xml.Linq;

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

        private MgLayer() { }

        internal XElement ToXml()
        {
            return new XElement("Layer", new XAttribute("Id", objectId), new XAttribute("Name", GetName() ?? string.Empty), new XAttribute("Definition", layerDefinition == null ? string.Empty : layerDefinition.ToString()),
                new XAttribute("FeatureSource", featureSourceId ?? string.Empty), new XAttribute("FeatureClass", featureClassName ?? string.Empty),
                new XAttribute("Visible", visible), new XAttribute("Selectable", Selectable), new XAttribute("Legend", displayInLegend), new XAttribute("LegendLabel", legendLabel),
                new XAttribute("Group", GetGroup() == null ? string.Empty : GetGroup().GetName()));
        }

        internal static MgLayer FromXml(XElement e, MgLayerGroupCollection groups)
        {
            var layer = new MgLayer
            {
                objectId = (string)e.Attribute("Id"),
                featureSourceId = (string)e.Attribute("FeatureSource"),
                featureClassName = (string)e.Attribute("FeatureClass"),
                visible = (bool)e.Attribute("Visible"),
                displayInLegend = (bool)e.Attribute("Legend"),
                legendLabel = (string)e.Attribute("LegendLabel"),
                Selectable = (bool)e.Attribute("Selectable")
            };
            string definition = (string)e.Attribute("Definition");
            layer.layerDefinition = definition.Length == 0 ? null : new MgResourceIdentifier(definition);
            layer.SetName((string)e.Attribute("Name"));
            layer.SetGroup(groups.GetItem((string)e.Attribute("Group")));
            return layer;
        }

        public override void SetVisible(bool bVisible) { visible = bVisible; }
        public override bool IsVisible() { return visible; }
        public void SetSelectable(bool selectable) { Selectable = selectable; }
        public void SetLegendLabel(string label) { legendLabel = label; }
        public void SetDisplayInLegend(bool display) { displayInLegend = display; }
        /// <summary>
        /// This stub always answers false; the platform's layer returns the expand-in-legend
        /// setting that its map definition gives the layer.
        /// </summary>
        public override bool GetExpandInLegend() { return false; }
        /// <summary>
        /// The body is empty in this stub, so nothing is marked for redraw; the platform's layer
        /// flags itself so that its next render is drawn again rather than taken from cache.
        /// </summary>
        public override void ForceRefresh() { }

        public override void SetLayerDefinition(MgResourceIdentifier layerDefinition, MgResourceService resourceService)
        {
            // Only the id is stored and the resource service is ignored, so the feature source and
            // class that the base constructor read from the old definition stay in place; the
            // platform's layer takes them from the new definition.
            this.layerDefinition = layerDefinition;
        }

        /// <summary>The layer's class (Schema:Class, or a class name of any schema) as its feature source describes it.</summary>
        public override MgClassDefinition GetClassDefinition()
        {
            int colon = featureClassName.IndexOf(':');
            return new MgFeatureService().GetClassDefinition(new MgResourceIdentifier(featureSourceId),
                colon < 0 ? null : featureClassName.Substring(0, colon), featureClassName.Substring(colon + 1));
        }

        public override MgFeatureReader SelectFeatures(MgFeatureQueryOptions options)
        {
            return new MgFeatureService().SelectFeatures(new MgResourceIdentifier(featureSourceId), featureClassName, options);
        }

        public override MgDataReader SelectAggregate(MgFeatureAggregateOptions options)
        {
            // This stub always throws; the platform's layer runs the aggregate query against its
            // feature source through the feature service.
            throw new NotSupportedException("Aggregates of a session layer are not kept.");
        }

        public override MgPropertyCollection UpdateFeatures(MgFeatureCommandCollection commands)
        {
            return new MgFeatureService().UpdateFeatures(new MgResourceIdentifier(featureSourceId), commands, false);
        }
    }
}
