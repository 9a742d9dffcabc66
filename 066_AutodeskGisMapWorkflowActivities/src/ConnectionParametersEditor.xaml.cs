/*
 * WPF input editor that lets the user pick an FDO provider for a ConnectToFdoDataStore activity
 * and hosts that provider's connection-parameter plugin control. On Loaded it fills the provider
 * combo from the FDO provider registry, whose names are cached statically. Choosing a provider
 * fetches or reuses a cached plugin, places its control in panelMain and records ProviderName and
 * FileName changes with the host window. The firstLoad flag marks a selection that restores the
 * activity's saved provider: that pass hands the activity's stored parameters to the plugin
 * instead of recording changes. When the host window closes with a true DialogResult, the activity
 * takes the plugin's parameter table and its NeedLoginInfo flag is adjusted.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;

using Autodesk.Gis.Map.Platform.Utils;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;

using OSGeo.FDO;
using OSGeo.FDO.ClientServices;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    public partial class ConnectionParametersEditor : UserControl, IInputEditor
    {
        #region Private Members
        private ConnectToFdoDataStore activity;
        /// <summary>
        /// Plugin for the currently selected provider. The closing handler reads it to set
        /// NeedLoginInfo and to hand its parameters back to the activity.
        /// </summary>
        private IConnectionParametersPlugin attachedPlugin;
        /// <summary>
        /// Holds one plugin per provider name, so switching back to a provider reuses the same
        /// plugin instance. A null result from the factory is stored as well, and the factory is
        /// not asked again for that name.
        /// </summary>
        private Dictionary<string, IConnectionParametersPlugin> providerToPlugins = new Dictionary<string, IConnectionParametersPlugin>();
        /// <summary>
        /// True while the activity's saved provider is being restored, and cleared at the end of
        /// the first selection change handled with it set.
        /// </summary>
        private bool firstLoad;
        private MapInputEditor parentWindow;
        /// <summary>
        /// Static, so the provider registry is read only once and the list is shared by every
        /// editor instance.
        /// </summary>
        private static ArrayList providers;
        /// <summary>
        /// Filled in the constructor with ProviderName and FileName, the two activity properties
        /// this editor records changes for.
        /// </summary>
        private StringCollection excludeProperties = new StringCollection();
        /// <summary>
        /// When set, this property name is passed to the plugin's SetFocus during the first load.
        /// </summary>
        private string focusedProperty;
        #endregion

        #region Public Static Properties
        public static ArrayList Providers
        {
            get
            {
                // Filled on first access only. Provider names that are null or empty are skipped.
                if (providers == null)
                {
                    // Register all the known providers as of now.
                    providers = new ArrayList();
                    IProviderRegistry providerRegistry = FeatureAccessManager.GetProviderRegistry();
                    ProviderCollection providerCollection = providerRegistry.GetProviders();
                    foreach (Provider provider in providerCollection)
                    {
                        string providerName = provider.Name;
                        if (!string.IsNullOrEmpty(providerName))
                        {
                            providers.Add(providerName);
                        }
                    }
                }
                return providers;
            }
        }
        #endregion

        #region Public Properties
        public string FocusedProperty
        {
            get { return focusedProperty; }
            set { focusedProperty = value; }
        }
        public StringCollection ExcludeProperties
        {
            get { return excludeProperties; }
        }
        #endregion

        #region Constructor
        public ConnectionParametersEditor(ConnectToFdoDataStore activity)
        {
            InitializeComponent();

            this.activity = activity;
            // Filling the combo is deferred to the Loaded event, so it runs each time the control
            // is loaded.
            this.Loaded += new RoutedEventHandler(ConnectionParametersEditor_Loaded);

            excludeProperties.Add("ProviderName");
            excludeProperties.Add("FileName");
        }
        #endregion

        #region IInputEditor Members
        public void SetHost(MapInputEditor inputEditor)
        {
            parentWindow = inputEditor;
            // Hooks the host's Closing event, so an accepted dialog writes the plugin's parameters
            // back to the activity.
            inputEditor.Closing += new System.ComponentModel.CancelEventHandler(window_Closing);

        }

        public FrameworkElement GetInputControl()
        {
            return this;
        }

        #endregion

        #region Helpers
        void window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            Window window = (sender as Window);
            // A cancelled dialog, or one closed without a result, leaves the activity unchanged.
            if (window.DialogResult == null || window.DialogResult.Value == false)
                return;

            // Only the generic plugin sets NeedLoginInfo, true exactly when its data-connect
            // plugin names a password key. Other plugins leave the flag as it was, apart from the
            // checks below.
            if (attachedPlugin is GenericConnectionParametersPlugin)
            {
                if (!string.IsNullOrEmpty((attachedPlugin as GenericConnectionParametersPlugin).DataConnectPlugin.PasswordParameterKey))
                {
                    activity.NeedLoginInfo = true;
                }
                else
                {
                    activity.NeedLoginInfo = false;
                }
            }

            // The Clear empties the activity's current table. The activity then holds the plugin's
            // own Hashtable instance, so the plugin's parameters must be a Hashtable for the cast
            // to succeed. When there is no plugin or it has none, the activity keeps the emptied table.
            activity.ConnectionParameters.Clear();
            if (attachedPlugin != null && attachedPlugin.ConnectionParameters != null)
            {
                activity.ConnectionParameters = (Hashtable)attachedPlugin.ConnectionParameters;

                // An empty Username or UserId turns NeedLoginInfo off, even after the generic
                // plugin set it on.
                if (activity.ConnectionParameters.Contains("Username") && string.IsNullOrEmpty(activity.ConnectionParameters["Username"].ToString()))
                    activity.NeedLoginInfo = false;

                if (activity.ConnectionParameters.Contains("UserId") && string.IsNullOrEmpty(activity.ConnectionParameters["UserId"].ToString()))
                    activity.NeedLoginInfo = false;
            }
        }

        void ConnectionParametersEditor_Loaded(object sender, RoutedEventArgs e)
        {
            providerCombo.Items.Clear();

            ComboBoxItem item;
            for (int i = 0; i < Providers.Count; i++)
            {
                item = new ComboBoxItem();
                // The display text is the second dot-separated part, so "OSGeo.SDF.3.6" shows as
                // "SDF". The full provider name stays in Tag, which the selection handler reads.
                string[] returnValues = Providers[i].ToString().Split('.');
                item.Content = returnValues[1];
                item.Tag = Providers[i];
                providerCombo.Items.Add(item);
            }

            if (!string.IsNullOrEmpty(activity.ProviderName))
            {
                // Set before the selection is assigned, so that change is handled as a restore
                // rather than a user edit.
                firstLoad = true;
                item = new ComboBoxItem();
                string[] returnValues = activity.ProviderName.Split('.');
                item.Content = returnValues[1];
                item.Tag = activity.ProviderName;
                providerCombo.SelectedItem = item;
                providerCombo.Text = returnValues[1];
            }
        }

        private void OnDataStoreChanged(object sender, SelectionChangedEventArgs e)
        {
            // Selection changes can arrive with nothing selected, for example while the items are
            // cleared.
            if (providerCombo.SelectedItem == null)
                return;

            ComboBoxItem item = (providerCombo.SelectedItem as ComboBoxItem);

            string providerName = item.Tag as string;

            // Skipped during the first load, so restoring the saved provider is not recorded as a
            // change.
            if (parentWindow != null && firstLoad == false)
            {
                // Record the Connection Type ComboBox value change.
                PropertyInfo providerNameProInfo = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), "ProviderName");
                parentWindow.RecordPropertyValueChange(new PropertyEventArgs(providerNameProInfo, providerName));
            }

            IConnectionParametersPlugin plugin = null;
            //Use a dictionary to store the cached plugins. If the dictionary has contained the plugin, use it directly.
            //Otherwise create a new one.
            if (providerToPlugins.ContainsKey(providerName))
            {
                plugin = providerToPlugins[providerName];
            }
            else
            {
                plugin = ConnectionPluginFactory.GetConnectionPlugin(providerName);
                providerToPlugins.Add(providerName, plugin);
            }

            // With no plugin for this provider, the previously attached plugin and its panel
            // content stay as they were.
            if (plugin == null) return;

            attachedPlugin = plugin;
            // Assigns connect activty
            plugin.ConnectActivity = this.activity;
            Control control = plugin.PluginControl;

            if (control == null) return;
            // A plugin control that is itself an IInputEditor is given the same host window.
            if (typeof(IInputEditor).IsAssignableFrom(control.GetType()))
            {
                IInputEditor editor = (IInputEditor)control;
                editor.SetHost(parentWindow);
            }

            panelMain.Children.Clear();
            panelMain.Children.Add(control);

            // A user-made provider change also records FileName. SDF and SHP take the plugin's
            // file name, while any other provider records an empty string and starts with its
            // plugin's parameter table cleared.
            if (firstLoad == false)
            {
                string fileName = string.Empty;
                // SDF and SHP FDO providers use file as their only connection parameter.
                if (providerName == "OSGeo.SDF.3.6" || providerName == "OSGeo.SHP.3.6")
                {
                    fileName = plugin.FileName;
                }
                else if (attachedPlugin != null && attachedPlugin.ConnectionParameters != null)
                {
                    attachedPlugin.ConnectionParameters.Clear();
                }

                PropertyInfo fileNameProInfo = ActivityHelper.GetPropertyInfo(activity.GetType().GetProperties(), "FileName");
                parentWindow.RecordPropertyValueChange(new PropertyEventArgs(fileNameProInfo, fileName));
            }

            // First loading
            if (firstLoad == true)
            {
                // Hands the activity's parameter table to the plugin, so a restored provider shows
                // the stored values.
                plugin.ConnectionParameters = activity.ConnectionParameters;
                if (!string.IsNullOrEmpty(FocusedProperty))
                    plugin.SetFocus(FocusedProperty);

                firstLoad = false;
            }
        }
        #endregion
    }
}
