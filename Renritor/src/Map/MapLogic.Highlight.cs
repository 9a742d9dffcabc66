using Renritor.Data;
using Renritor.Graphic;

namespace Renritor.Map
{
    /// <summary>
    /// What the map shows for the position finder: the highlighted features, the marked points and
    /// the window zoomed to, kept on the map logic for the session's map to draw.
    /// </summary>
    public partial class MapLogic
    {
        /// <summary>Which geometries a highlight fills.</summary>
        public enum HighlightModes
        {
            All,
            PolygonAndPoint,
            Line
        }

        /// <summary>The features highlighted last; null when none.</summary>
        public FeatureList HighlightedFeatures { get; private set; }

        public HighlightModes HighlightMode { get; private set; }

        /// <summary>The features whose points are marked; null when none.</summary>
        public FeatureList MarkedFeatures { get; private set; }

        public string MarkSymbol { get; private set; }

        /// <summary>The window the map was zoomed to last (lower left, upper right); null until it is.</summary>
        public Point ZoomLowerLeft { get; private set; }

        public Point ZoomUpperRight { get; private set; }

        /// <summary>Whether the map is to zoom to the highlighted features.</summary>
        public bool ZoomToHighlighted { get; private set; }

        public void HighlightFeatures(FeatureList features, HighlightModes mode, bool zoomGoTo)
        {
            HighlightedFeatures = features;
            HighlightMode = mode;
            ZoomToHighlighted = zoomGoTo;
            WriteMessage(features.Count + " feature(s) highlighted");
        }

        public void MarkPoints(FeatureList features, string symbolName)
        {
            MarkedFeatures = features;
            MarkSymbol = symbolName;
        }

        public void UnmarkPoints()
        {
            MarkedFeatures = null;
        }

        public void ZoomGoTo(Point lowerLeft, Point upperRight)
        {
            ZoomLowerLeft = lowerLeft;
            ZoomUpperRight = upperRight;
            ZoomToHighlighted = false;
        }
    }
}
