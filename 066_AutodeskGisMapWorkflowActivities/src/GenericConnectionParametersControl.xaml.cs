/*
 * Embeds a WinForms data-connection plugin control in a WPF user control so a connect activity's
 * parameters can be edited in the workflow editor. The constructor hides the plugin's own connect
 * button and connection-name fields, shifts and restyles its children, and copies in parameters
 * already saved on the activity when the providers match. For WFS, WMS and ODBC providers a
 * separate login button is shown, and it is enabled only while the server or source text is
 * non-empty. Clicking it collects credentials in a login dialog and pushes them into that
 * provider's connection control. The MapInputEditor framework calls SetHost after construction to
 * size the host grid's first row.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using System.Drawing;
using System.Windows.Forms.Integration;
using ws = System.Windows.Forms;
using Autodesk.Gis.Map.DataConnect;
using Autodesk.Gis.Map.DataConnect.UI;
using Autodesk.Gis.Map.Platform.Utils;
using Autodesk.Gis.Map.UI;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    #region GenericConnectionParametersControl

    /// <summary>
    /// Class for the generic parameter editor for the connect activities.
    /// </summary>
    internal partial class GenericConnectionParametersControl : UserControl, IInputEditor
    {
        #region Properties

        /// <summary>
        /// Supplies the provider name, the DataConnectPlugin whose control is embedded, and the
        /// ConnectActivity whose stored parameters seed that control.
        /// </summary>
        private GenericConnectionParametersPlugin plugin = null;
        /// <summary>
        /// Null until SetHost is called.
        /// </summary>
        private MapInputEditor parentWindow = null;

        /// <summary>
        /// UserName, Password and RememberPassword hold the values from the last login dialog that
        /// was closed with OK. They prefill the next dialog and are copied into the provider's
        /// connection control.
        /// </summary>
        public string UserName
        {
            get { return this.userName; }
            set { this.userName = value; }
        }

        public string Password
        {
            get { return this.passeword; }
            set { this.passeword = value; }
        }

        public bool RememberPassword
        {
            get { return this.rememberPassword; }
            set { this.rememberPassword = value; }
        }

        #endregion

        #region Member Variables

        private string userName;
        private string passeword;
        private bool rememberPassword;

        #endregion

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the GenericConnectionParametersControl class.
        /// </summary>
        /// <param name="plugin">The GenericConnectionParametersPlugin, which provides the
        /// data connection parameter framework.</param>
        public GenericConnectionParametersControl(GenericConnectionParametersPlugin plugin)
        {
            InitializeComponent();
            this.plugin = plugin;

            // A WinForms control has to be wrapped in a WindowsFormsHost before it can be placed
            // in a WPF panel.
            WindowsFormsHost host = new WindowsFormsHost();
            host.Child = plugin.DataConnectPlugin.PluginControl;
            // A transparent background lets the surrounding WPF background show through the plugin
            // control.
            host.Child.BackColor = System.Drawing.Color.Transparent;

            // AdjustPluginControl uses this result without a null check, so the plugin control
            // must derive from ws.UserControl.
            ws.UserControl userControl = plugin.DataConnectPlugin.PluginControl as ws.UserControl;
            AdjustPluginControl(userControl);

            // Right padding is set only under the Vista Aero theme, with a fixed value for each
            // provider; other themes keep the default padding. The MySQL and Oracle name tests run
            // before the HostConnectionPlugin type test, so those providers take their own value.
            if (Utility.CurrentTheme == Theme.Vista_Aero)
            {
                if (this.plugin.ProviderName == "OSGeo.MySQL.3.6")
                {
                    host.Padding = new Thickness(0d, 0d, 40d, 0d);
                }
                else if (this.plugin.ProviderName == "Autodesk.Oracle.3.6")
                {
                    host.Padding = new Thickness(0d, 0d, 38d, 0d);
                }
                else if (this.plugin.DataConnectPlugin is HostConnectionPlugin)
                {
                    host.Padding = new Thickness(0d, 0d, 47d, 0d);
                }
                else if (this.plugin.ProviderName == "OSGeo.ArcSDE.3.6")
                {
                    host.Padding = new Thickness(0d, 0d, 38d, 0d);
                }
                else
                {
                    host.Padding = new Thickness(0d, 0d, 33d, 0d);
                }
            }

            CustomerControlPanel.Children.Add(host);

            // The plugin is attached to the provider before the saved parameters are copied into
            // it below.
            this.plugin.DataConnectPlugin.Attach(this.plugin.ProviderName, null);

            // Saved parameters are reused only when the activity was saved for the same provider
            // and holds at least one parameter; otherwise nothing is copied.
            if (this.plugin.ConnectActivity.ProviderName ==
                this.plugin.DataConnectPlugin.ProviderName && this.plugin.ConnectActivity.ConnectionParameters.Count > 0)
            {
                // Two-stage plugins receive the saved values as their stage-two parameters; all
                // other plugins receive them as their single parameter set.
                if (this.plugin.DataConnectPlugin.TwoStageConnect)
                {
                    this.plugin.DataConnectPlugin.ConnectionParametersStageTwo = this.plugin.ConnectActivity.ConnectionParameters;
                }
                else
                {
                    this.plugin.DataConnectPlugin.ConnectionParameters = this.plugin.ConnectActivity.ConnectionParameters;
                }
            }

            //Adjust for All The UI Controls For Web Services
            if (this.plugin.ProviderName == "OSGeo.WFS.3.6" || this.plugin.ProviderName == "OSGeo.WMS.3.6" || this.plugin.ProviderName == "OSGeo.ODBC.3.6")
            {
                // The login button starts disabled. The handlers are attached after the saved
                // parameters have been copied in, so text already in the boxes does not enable the
                // button until that text changes again.
                this.btnLogin.IsEnabled = false;
                this.loginButtonDockPanel.Visibility = Visibility.Visible;
                // The name lookup searches only the plugin control's direct children and gives
                // null when no child has that name, in which case that handler is not attached.
                ws.ComboBox comboboxUrl = host.Child.Controls["comboBoxServerName"] as ws.ComboBox;
                ws.TextBox textBoxSourceName = host.Child.Controls["textBoxSourceName"] as ws.TextBox;

                if (comboboxUrl != null)
                    comboboxUrl.TextChanged += new EventHandler(serverCombo_TextChanged);

                if (textBoxSourceName != null)
                    textBoxSourceName.TextChanged += new EventHandler(sourceTextBox_TextChanged);
            }
            else
            {
                this.loginButtonDockPanel.Visibility = Visibility.Collapsed;
            }
        }

        /// <summary>
        /// Each handler looks only at its own box, so the button follows whichever box changed
        /// last. For example, clearing the source box disables login even if the server box still
        /// has text.
        /// </summary>
        private void sourceTextBox_TextChanged(object sender, EventArgs e)
        {
            if (String.IsNullOrEmpty((sender as ws.TextBox).Text))
            {
                this.btnLogin.IsEnabled = false;
            }
            else
            {
                this.btnLogin.IsEnabled = true;
            }
        }

        private void serverCombo_TextChanged(object sender, EventArgs e)
        {
            if (String.IsNullOrEmpty((sender as ws.ComboBox).Text))
            {
                this.btnLogin.IsEnabled = false;
            }
            else
            {
                this.btnLogin.IsEnabled = true;
            }
        }

        #endregion

        #region adjust ui control

        /// <summary>
        /// Walks the child tree and sets labels to white bold text, check boxes to white text and
        /// buttons to the ButtonFace background. It descends only into Panel and UserControl
        /// children, so controls inside any other kind of container keep their style.
        /// </summary>
        private void AdjustUIStyleForWorkflow(ws.Control control)
        {
            foreach (ws.Control ctl in control.Controls)
            {
                if (ctl is ws.Label)
                {
                    ws.Label label = ctl  as ws.Label;
                    label.ForeColor = Color.White;
                    // The new font is built from the label's current font with Bold OR-ed into its
                    // style, so existing styles such as italic are kept.
                    label.Font = new System.Drawing.Font(label.Font, label.Font.Style | System.Drawing.FontStyle.Bold);
                }
                else if (ctl is ws.CheckBox)
                {
                    ((ws.CheckBox)ctl).ForeColor = Color.White;
                }
                else if (ctl is ws.Button)
                {
                    (ctl as ws.Button).BackColor = System.Drawing.SystemColors.ButtonFace;
                }
                else if (ctl is ws.Panel || ctl is ws.UserControl)
                {
                    AdjustUIStyleForWorkflow(ctl);
                }
            }
        }

        /// <summary>
        /// Hides the plugin's own connect button and connection-name fields, clears its minimum
        /// size so it can shrink, sets a theme-dependent height for HostConnectionPlugin controls,
        /// and moves every direct child upward.
        /// </summary>
        private void AdjustPluginControl(ws.UserControl userControl)
        {
            // To Hide the originalOK/Connect button on connection login panels
            userControl.MinimumSize = new System.Drawing.Size(new System.Drawing.Point(0, 0));
            // Each named child looked up in this method is used without a null check, so the
            // plugin control must contain all of them.
            userControl.Controls["buttonConnect"].Visible = false;
            if (this.plugin.DataConnectPlugin is HostConnectionPlugin)
            {
                if (Utility.CurrentTheme == Theme.Vista_Aero)
                {
                    userControl.Height = 278;
                }
                else
                {
                    userControl.Height = 268;
                }
            }

            //for DCF is always enabled/change the size of the dataconnection control
            System.Drawing.Point ptLocation;
            // Moves every direct child up by 46 pixels under Vista Aero and by 35 otherwise,
            // including children that are hidden afterwards. For example, a control at Y=50 ends
            // at 4 or 15; nested children move with their parent.
            foreach (ws.Control ctl in userControl.Controls)
            {
                // Location is a Point struct, so its Y cannot be changed in place; the value is
                // copied, changed and assigned back.
                ptLocation = ctl.Location;
                if (Utility.CurrentTheme == Theme.Vista_Aero)
                {
                    ptLocation.Y -= 46;
                }
                else
                {
                    ptLocation.Y -= 35;
                }
                ctl.Location = ptLocation;
            }
            // Setting a zero height as well as hiding the controls leaves them with no height.
            userControl.Controls["labelConnectionName"].Visible = false;
            userControl.Controls["labelConnectionName"].Height = 0;
            userControl.Controls["textBoxConnectionName"].Visible = false;
            userControl.Controls["textBoxConnectionName"].Height = 0;

            //ado... ui should be unified as AutoCAD Map3D Workflow UI style
            AdjustUIStyleForWorkflow(userControl);
        }

        #endregion

        #region UIClick

        //For Web Services: Login button click
        private void btnLoginClick(object sender, EventArgs e)
        {
            // The dialog opens with the connection name and the current credentials. Neither user
            // name nor password is required, so empty values are accepted.
            ConnectionLoginForm loginForm = new ConnectionLoginForm(this.plugin.DataConnectPlugin.ConnectionName, UserName, Password, RememberPassword);
            loginForm.RequireUserName = false;
            loginForm.RequirePassword = false;
            // Cancelling the dialog keeps the previous credentials and leaves the connection
            // control unchanged.
            if (loginForm.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                //set login
                this.UserName = loginForm.UserName;
                this.Password = loginForm.Password;
                this.RememberPassword = loginForm.RememberPassword;

                //"To set "User Name" and "Password" for WMS for Connection UI:
                if (this.plugin.ProviderName == "OSGeo.WMS.3.6")
                {
                    // The cast result is used without a null check, so for this provider name the
                    // plugin control must be a WMSConnectionControl. The WFS and ODBC branches
                    // below follow the same rule with their own control types.
                    WMSConnectionControl wmsConnectionControl = this.plugin.DataConnectPlugin.PluginControl as WMSConnectionControl;
                    wmsConnectionControl.UserName = this.UserName;
                    wmsConnectionControl.Password = this.Password;
                    wmsConnectionControl.RememberPassword = this.RememberPassword;
                }
                //To set "User Name" and "Password" for WFS for Connection UI:
                else if (this.plugin.ProviderName == "OSGeo.WFS.3.6")
                {
                    WFSConnectionControl wfsConnectionControl = this.plugin.DataConnectPlugin.PluginControl as WFSConnectionControl;
                    wfsConnectionControl.UserName = this.UserName;
                    wfsConnectionControl.Password = this.Password;
                    wfsConnectionControl.RememberPassword = this.RememberPassword;
                }
                //To set "User Name" and "Password" for ODBC for Connection UI:
                else if (this.plugin.ProviderName == "OSGeo.ODBC.3.6")
                {
                    ODBCConnectionControl odbcConnectionControl = this.plugin.DataConnectPlugin.PluginControl as ODBCConnectionControl;
                    odbcConnectionControl.UserName = this.UserName;
                    odbcConnectionControl.Password = this.Password;
                    odbcConnectionControl.RememberPassword = this.RememberPassword;
                }
            }
        }

        #endregion

        #region IInputEditor Members

        /// <summary>
        /// Gets the System.Windows.FrameworkElement this object is hosting.
        /// </summary>
        /// <returns>The System.Windows.FrameworkElement this object hosts, which generally
        /// returns with itself.</returns>
        public FrameworkElement GetInputControl()
        {
            return (this as FrameworkElement);
        }

        /// <summary>
        /// Gets the StringCollection of the properties the editor do not
        /// want to see being shown in the MapInputEditor host.
        /// </summary>
        /// <returns>The StringCollection of the properties the editor do not
        /// want to see being shown in the MapInputEditor host.</returns>
        public System.Collections.Specialized.StringCollection ExcludeProperties
        {
            get
            {
                // A new empty collection is returned on each call, so the host hides none of this
                // editor's properties.
                return new System.Collections.Specialized.StringCollection();
            }
        }

        /// <summary>
        /// Sets the MapInputEditor host instance.
        /// </summary>
        /// <param name="inputEditor">The MapInputEditor host instance. It is set by the framework.</param>
        public void SetHost(MapInputEditor inputEditor)
        {
            parentWindow = inputEditor;

            // If the host has no grid named coreGrid, the layout is left as it is. Otherwise the
            // first row sizes to its content, so the embedded plugin control's height drives the
            // layout.
            Grid mainGrid = parentWindow.FindName("coreGrid") as Grid;
            if (mainGrid != null)
            {
                mainGrid.RowDefinitions[0].Height = GridLength.Auto;
            }
        }

        #endregion
    }

    #endregion
}
