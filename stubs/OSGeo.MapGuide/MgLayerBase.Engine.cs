// Stand-in for the map server platform API: what the map add-on's engine stand-in (MapHost) sets on a
// layer it keeps (its name, definition, feature source and class), which the wrappers it hands out
// take over (see MgDisposable).
namespace OSGeo.MapGuide
{
    public abstract partial class MgLayerBase
    {
        /// <summary>Sets the layer's name, definition, feature source and class (schema:class) as the engine keeps them.</summary>
        public void Define(string layerName, MgResourceIdentifier definition, string featureSource, string featureClass)
        {
            name = layerName;
            layerDefinition = definition;
            featureSourceId = featureSource;
            featureClassName = featureClass;
        }
    }
}
