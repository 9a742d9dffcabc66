/*
 * Abstract hooks that receive feature source and layer URLs with their definition XML, or a map
 * resource id; only LayerToBeAdded returns a string.
 */
using System;

namespace Autodesk.Gis.Map.MapPublish
{
    public abstract class IMgpUploaderListener
    {
        public abstract void FeatureSourceToBeAdded(String fSUrl, String fSDefinitionXml);
        public abstract String LayerToBeAdded(String layerUrl, String layerDefinitionXml);
        public abstract void MapToBeAdded(String mapResourceId);
    }
}
