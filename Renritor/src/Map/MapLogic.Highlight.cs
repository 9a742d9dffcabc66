using System.Linq;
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
            Line,
            /// <summary>A highlight that replaces the one before (every highlight does): the features selected and shown as the position finder's are.</summary>
            Replace = PolygonAndPoint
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
            if (MapInterface != null)
            {
                MapFeatureClassFIDs fcFIDs = new MapFeatureClassFIDs();
                foreach (Feature feature in features)
                    fcFIDs.Add(feature.FeatureClass, feature.FID);
                MapInterface.HighlightFeaturesEx(Handle, fcFIDs, (int)mode, zoomGoTo ? new ZoomInformation() : null);
            }
        }

        public void HighlightFeatures(long[] fids, HighlightModes mode, bool zoomGoTo)
        {
            HighlightFeatures(new FeatureList(Connection, fids, true), mode, zoomGoTo);
        }

        public void MarkPoints(FeatureList features, string symbolName)
        {
            MarkedFeatures = features;
            MarkSymbol = symbolName;
            if (MapInterface != null)
                MapInterface.MarkPoints(Handle, features.Select(feature => feature.FID).ToArray(), symbolName);
        }

        public void UnmarkPoints()
        {
            MarkedFeatures = null;
            if (MapInterface != null)
                MapInterface.UnmarkPoints(Handle);
        }

        public void ZoomGoTo(Point lowerLeft, Point upperRight)
        {
            ZoomLowerLeft = lowerLeft;
            ZoomUpperRight = upperRight;
            ZoomToHighlighted = false;
            if (MapInterface != null)
                MapInterface.ZoomGoTo(Handle, lowerLeft.X, lowerLeft.Y, upperRight.X, upperRight.Y);
        }
    }
}
