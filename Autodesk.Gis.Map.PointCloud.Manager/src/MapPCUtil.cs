using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Utilities.PointCloud;

namespace Autodesk.Gis.Map.PointCloud
{
    /// <summary>
    /// The point-cloud layers of the current map as the managers and dialogs reach them: the
    /// index files added to the map, with each one's filter and styles. The Display Manager's
    /// selection is its MAPDMNODETYPE system variable; the selected point-cloud layer is the one
    /// added last.
    /// </summary>
    public static class MapPCUtil
    {
        private class Layer
        {
            public string IndexFile;
            public ushort EPSGCode;
            public List<SelectionDef> Filter;
            public Stylization Classified, Elevation, Intensity;
        }

        private static readonly List<Layer> layers = new List<Layer>();

        /// <summary>Raised when a layer's style changed and the map is to be drawn again.</summary>
        public static event EventHandler Changed;

        /// <summary>The index file of the layer selected when a manager was opened from the ribbon.</summary>
        public static string SelectedIndexFile { get; private set; }

        private static Layer Selected
        {
            get
            {
                string node = Convert.ToString(Application.GetSystemVariable("MAPDMNODETYPE"));
                if (!node.Equals("pointcloud", StringComparison.OrdinalIgnoreCase) && !node.Equals("pointcloudgroup", StringComparison.OrdinalIgnoreCase))
                    return null;
                return layers.LastOrDefault();
            }
        }

        public static bool AddPointCloudElementsToMap(List<string> indexFiles, List<ushort> epsgCodes)
        {
            bool added = false;
            for (int i = 0; i < indexFiles.Count; i++)
            {
                if (string.IsNullOrEmpty(indexFiles[i]) || !System.IO.File.Exists(indexFiles[i]))
                    continue;
                layers.Add(new Layer { IndexFile = indexFiles[i], EPSGCode = i < epsgCodes.Count ? epsgCodes[i] : (ushort)0 });
                added = true;
            }
            return added;
        }

        public static void GetIndexFileNames(ref List<string> indexFiles)
        {
            indexFiles.AddRange(layers.Select(l => l.IndexFile));
        }

        public static bool SetSelectedPCLayerIndexFileName()
        {
            Layer layer = Selected;
            SelectedIndexFile = layer == null ? null : layer.IndexFile;
            return layer != null;
        }

        public static bool IsAmbercoreValidEPSG(int code) { return code > 0 && code <= 32767; }

        public static void GetFilter(ref List<SelectionDef> filter)
        {
            Layer layer = Selected;
            filter = layer == null ? null : layer.Filter;
        }

        public static void SetFilter(List<SelectionDef> filter)
        {
            Layer layer = Selected;
            if (layer != null) layer.Filter = filter;
        }

        public static bool GetStylizationData(ref Stylization classified, ref Stylization elevation, ref Stylization intensity)
        {
            Layer layer = Selected;
            if (layer == null) return false;
            if (layer.Classified == null && layer.Elevation == null && layer.Intensity == null)
                Defaults(layer, out layer.Classified, out layer.Elevation, out layer.Intensity);
            classified = layer.Classified;
            elevation = layer.Elevation;
            intensity = layer.Intensity;
            return true;
        }

        public static bool GetDefaultStylizationData(ref Stylization classified, ref Stylization elevation, ref Stylization intensity)
        {
            Layer layer = Selected;
            if (layer == null) return false;
            Defaults(layer, out classified, out elevation, out intensity);
            return true;
        }

        public static void SetStylizationData(Stylization classified, Stylization elevation, Stylization intensity)
        {
            Layer layer = Selected;
            if (layer == null) return;
            layer.Classified = classified ?? layer.Classified;
            layer.Elevation = elevation ?? layer.Elevation;
            layer.Intensity = intensity ?? layer.Intensity;
        }

        public static void FireChangedNotification(bool redraw)
        {
            EventHandler handler = Changed;
            if (redraw && handler != null) handler(null, EventArgs.Empty);
        }

        /// <summary>
        /// The default styles of a layer: one band a LAS class (0-31) in a colour wheel, and five
        /// bands over the file's elevation (blue to red) and intensity (black to white) ranges.
        /// </summary>
        private static void Defaults(Layer layer, out Stylization classified, out Stylization elevation, out Stylization intensity)
        {
            var info = new ISDFileInfo(layer.IndexFile);
            classified = new Stylization(StylizationType.StylizationTypeClassification, 0, 31);
            for (int c = 0; c <= 31; c++)
            {
                Color hue = ColorFromHue(c * 360.0 / 32);
                classified.AppendRule(new StyleRule { color = AutoCAD.Colors.Color.FromRgb(hue.R, hue.G, hue.B), minValue = c, maxValue = c });
            }
            elevation = Stylization.Ramp(StylizationType.StylizationTypeElevation, info.ZMin, info.ZMax, 5, Color.Blue, Color.Red);
            intensity = Stylization.Ramp(StylizationType.StylizationTypeIntensity, info.IntensityMin, info.IntensityMax, 5, Color.Black, Color.White);
        }

        private static Color ColorFromHue(double hue)
        {
            double x = 1 - Math.Abs(hue / 60 % 2 - 1);
            double r = 0, g = 0, b = 0;
            switch ((int)(hue / 60))
            {
                case 0: r = 1; g = x; break;
                case 1: r = x; g = 1; break;
                case 2: g = 1; b = x; break;
                case 3: g = x; b = 1; break;
                case 4: r = x; b = 1; break;
                default: r = 1; b = x; break;
            }
            return Color.FromArgb((int)(r * 255), (int)(g * 255), (int)(b * 255));
        }
    }

    /// <summary>Asked by the map add-on before it quits; false keeps it running.</summary>
    public interface IBeginQuitCallBack
    {
        bool ShouldQuitMap();
    }

    /// <summary>
    /// The map add-on's quit query: before the CAD program quits, the one callback set is asked,
    /// and a refusal keeps it running. (The console host does not quit while plug-ins run.)
    /// </summary>
    public static class MapBeginQuit
    {
        private static IBeginQuitCallBack callBack;

        public static void SetBeginQuitCallBack(IBeginQuitCallBack value) { callBack = value; }

        /// <summary>Whether the map may quit now.</summary>
        public static bool ShouldQuit() { return callBack == null || callBack.ShouldQuitMap(); }
    }
}
