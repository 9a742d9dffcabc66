// Stand-in for the map add-on's managed wrapper of its native overlay engine (OverlayMgd.FeatureEditor),
// as the workflow's Overlay activity and overlay windows (066) call it. The engine itself is native
// and not here: an overlay ends with an error naming it, and no tolerances are suggested.
using System;

namespace OverlayMgd
{
    public static class FeatureEditor
    {
        /// <summary>Overlays two layers into the output file.</summary>
        public static bool Overlay(string sourceLayer, string overlayLayer, string overlayType, string outputFile, string outputClass,
            int outputProperties, double lengthTolerance, double floor, double ceiling)
        {
            throw new NotSupportedException("The map add-on's native overlay engine is not part of this installation.");
        }

        /// <summary>Overlays two feature classes (feature source, schema, class) into the output file.</summary>
        public static bool Overlay(string sourceFeatureSource, string sourceSchema, string sourceClass, string overlayType,
            string overlayFeatureSource, string overlaySchema, string overlayClass, string outputFile, string outputClass,
            int outputProperties, double lengthTolerance, double floor, double ceiling)
        {
            throw new NotSupportedException("The map add-on's native overlay engine is not part of this installation.");
        }

        /// <summary>Suggests the length tolerance and the floor and ceiling for two feature classes;
        /// false when it cannot, which the engine's absence here always is.</summary>
        public static bool SuggestOverlayTolerances(string sourceFeatureSource, string sourceSchema, string sourceClass,
            string overlayFeatureSource, string overlaySchema, string overlayClass, ref double lengthTolerance, ref double floor, ref double ceiling)
        {
            return false;
        }
    }
}
