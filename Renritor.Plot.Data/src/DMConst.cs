using System;

namespace Renritor.Plot.Data.Model
{
    /// <summary>
    /// The names of the plot data model's own feature classes that display models draw: the plot API checks a
    /// layer's class by its prefix, the web plot library lists the classes by name.
    /// </summary>
    public static class DMConst
    {
        /// <summary>The plot's vector feature classes.</summary>
        public static readonly string[] FeatureClassNames =
        {
            "PLT_PLOT", "PLT_PLOT_MAP", "PLT_PLOT_COVER", "PLT_PLOT_DECORATION", "PLT_PLOT_DECORATION_TEXT", "PLT_PLOT_IMAGE",
            "PLT_PLOT_LEGEND", "PLT_PLOT_NA", "PLT_PLOT_SCALEBAR", "PLT_PLOT_CROSSHAIR", "PLT_PLOT_GRID", "PLT_PLOT_GRID_EXTLINE",
            "PLT_PLOT_GRID_FRAME", "PLT_PLOT_ISLAND_COVER", "PLT_PLOT_DECORATION_TBL", "PLT_PLOT_GRID_EXTLINE_TBL", "PLT_PLOT_TBL"
        };

        /// <summary>The plot's label feature classes (none of its own is named; a data model's PLT_LBL_ classes are checked by prefix).</summary>
        public static readonly string[] LabelFeatureClassNames = new string[0];

        /// <summary>The plot's views.</summary>
        public static readonly string[] ViewNames = { "PLT_V_FRAME", "PLT_V_GRID_EXTLINE_TBL" };

        /// <summary>The plot's vector feature classes (PLT_PLOT_...).</summary>
        public static bool IsPlotFeatureClass(string featureClassName)
        {
            return Starts(featureClassName, "PLT_PLOT") && !IsPlotView(featureClassName);
        }

        /// <summary>The plot's views (PLT_V_...).</summary>
        public static bool IsPlotView(string featureClassName)
        {
            return Starts(featureClassName, "PLT_V_");
        }

        /// <summary>The plot's label feature classes (PLT_LBL_...).</summary>
        public static bool IsPlotLabelFeatureClass(string featureClassName)
        {
            return Starts(featureClassName, "PLT_LBL_");
        }

        /// <summary>Topic feature classes of the plot (PLT_TOPIC_...), held by the connection's data.</summary>
        public static bool IsPlotTopicFeatureClass(string featureClassName, Renritor.Data.TBConnection connection)
        {
            return Starts(featureClassName, "PLT_TOPIC_");
        }

        private static bool Starts(string name, string prefix)
        {
            return null != name && name.StartsWith(prefix, StringComparison.OrdinalIgnoreCase);
        }
    }
}
