using Autodesk.Gis.Map.DataConnect.Plugins;

namespace Autodesk.Gis.Map.DataConnect.Plugins
{
    /// <summary>
    /// IDataConnectBrowseFeatureSourcePlugin defines the requirements for providing graphical FDO browsing capability and associating it with a feature source.
    /// </summary>
    public interface IDataConnectBrowseFeatureSourcePlugin : IDataConnectPlugin
    {
        /// <summary>
        /// Initialize the plugin to provide schema information.
        /// </summary>
        /// <param name="providerName">Unique name of the provider.</param>
        /// <param name="featureSourceName">Unique name of the feature source.</param>
        void Initialize(string providerName, string featureSourceName);

        /// <summary>
        /// Both names are null until Initialize succeeds.
        /// </summary>
        string ProviderName { get; }
        string FeatureSourceName { get; }
    }
}
