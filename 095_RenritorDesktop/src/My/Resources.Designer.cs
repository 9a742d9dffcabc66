namespace Renritor.Desktop.My.Resources {
    using System.Globalization;
    using System.Resources;

    /// <summary>The program's string resources (My/Resources.resx).</summary>
    internal static class Resources {
        private static ResourceManager resourceMan;

        internal static ResourceManager ResourceManager {
            get {
                if (resourceMan == null)
                    resourceMan = new ResourceManager("Renritor.Desktop.My.Resources", typeof(Resources).Assembly);
                return resourceMan;
            }
        }

        internal static CultureInfo Culture { get; set; }

        internal static string UpdateMetricsExpMsg {
            get { return ResourceManager.GetString("UpdateMetricsExpMsg", Culture); }
        }
    }
}
