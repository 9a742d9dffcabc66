/*
 * Declares the contracts between a host and its UI plugins. A host exposes its application object,
 * and each plugin attaches to a host and supplies a UserControl. Connection plugins expose named
 * string parameters, a validity check and a change event. A credentials interface tells the host
 * which parameters hold the username and password.
 */
using System.Windows.Forms;

using Autodesk.Gis.Plugins;

namespace Autodesk.Gis.Map.DataConnect.Plugins
{
    #region IDataConnectPlugin section
    public interface IDataConnectPluginHost
    {
        object HostApplication
        {
            get;
        }
    }

    public interface IDataConnectPlugin : IPlugin
    {
        /// <summary>
        /// Attach this plugin to the specified host.
        /// </summary>
        void Attach(IDataConnectPluginHost host);

        /// <summary>
        /// Detach this plugin from its host.
        /// </summary>
        void Detach();

        IDataConnectPluginHost Host
        {
            get;
        }

        UserControl ClientControl
        {
            get;
        }
    }
    #endregion IDataConnectPlugin section

    #region IDataConnectConnectionPlugin section
    public interface IDataConnectConnectionPlugin : IDataConnectPlugin
    {
        /// <summary>
        /// Initialize the plugin to provide connection information for this provider.
        /// </summary>
        /// <param name="providerName">Unique name of the provider.</param>
        void Initialize(string providerName);

        string ProviderName { get; }

        string[] ConnectionParameterNames { get; }

        string GetConnectionParameter(string name);

        void SetConnectionParameter(string name, string value);

        /// <summary>
        /// Each implementation decides what valid means; the generic connection plugin requires
        /// non-blank text in every required parameter.
        /// </summary>
        bool ConnectionParametersValid { get; }
       
        void SetConnectionParametersToDefaults();

        event ParameterValueChangedEventHandler ParameterValueChangedEvent;
    }

    /// <summary>
    /// sender is the plugin, and e.ParameterName names the parameter whose value changed.
    /// </summary>
    public delegate void ParameterValueChangedEventHandler(object sender, ParameterValueChangedEventArgs e);

    #endregion IDataConnectConnectionPlugin section

    #region IDataConnectConnectionCredentials section

    /// <summary>
    /// Each name refers to an entry in ConnectionParameterNames; in the generic connection plugin
    /// an empty string means there is no such parameter.
    /// </summary>
    public interface IDataConnectConnectionCredentials
    {
        string UsernameParameterName { get; }
        string PasswordParameterName { get; }
        string RememberPasswordParameterName { get; }
        bool  AllowCredentialsFormOverride { get; }
        bool  CredentialsFormOverridden { get; set; }
    }

    #endregion IDataConnectConnectionCredentials section
}
