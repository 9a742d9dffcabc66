/*
 * Builds a connection form for a named provider at run time. Initialize asks the provider's
 * connection manager for a connection and reads its connection property dictionary. It then lays
 * out one label and one text box or combo box per property in a two-column table, with a login
 * button in the last row. _propNameToCtrl maps each property name to its editor, so the host can
 * read and write values by name, and each editor's Tag holds the flags used for validation. Each
 * edit re-checks those flags to enable or disable the login button and can raise
 * ParameterValueChangedEvent. The login button copies the edited values into a new connection,
 * opens it and reloads the editors from it.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

using OSGeo.FDO;
using OSGeo.FDO.Connections;
using OSGeo.FDO.ClientServices;

namespace Autodesk.Gis.Map.DataConnect.Plugins
{
    /// <summary>
    /// Carries the name of the connection property whose editor text changed;
    /// editorCtrl_TextChanged passes an empty string when the sender's Tag holds no
    /// FdoPropertyInfo.
    /// </summary>
    public class ParameterValueChangedEventArgs : EventArgs
    {
        private string parameterName;

        public ParameterValueChangedEventArgs(string parameterName)
        {
            this.parameterName = parameterName;
        }

        public string ParameterName
        {
            get
            {
                return parameterName;
            }
        }
    }

    public partial class GenericProviderConnectionPlugin : UserControl, IDataConnectConnectionPlugin, IDataConnectConnectionCredentials
    {
        #region Generic Data Connect plugin wrapper routines

        /// <summary>
        /// The designer's table must exist first, because every later rebuild fills
        /// tableLayoutPanel1.
        /// </summary>
        public GenericProviderConnectionPlugin()
        {
            InitializeComponent();
            InitializePluginInfo();
        }

        protected void InitializePluginInfo()
        {
            // The plugin info strings are looked up by name in the assembly's string resources; a
            // name missing from the resources leaves that property null.
            Title = Resources.GetString("Plugin_Title");
            Description = Resources.GetString("Plugin_Description");
            Company = Resources.GetString("Plugin_Company");
            Version = Resources.GetString("Plugin_Version");
        }

        #region IPlugin section

        protected string title = null;
        public string Title
        {
            get
            {
                return title;
            }
            set
            {
                title = value;
            }
        }

        protected string description = null;
        public string Description
        {
            get
            {
                return description;
            }
            set
            {
                description = value;
            }
        }

        protected string company = null;
        public string Company
        {
            get
            {
                return company;
            }
            set
            {
                company = value;
            }
        }

        protected string version = null;
        public string Version
        {
            get
            {
                return version;
            }
            set
            {
                version = value;
            }
        }

        /// <summary>
        /// Stays null unless the host assigns it; nothing in this class fills it.
        /// </summary>
        protected Type[] dependencies = null;
        public Type[] Dependencies
        {
            get
            {
                return dependencies;
            }
            set
            {
                dependencies = value;
            }
        }

        #endregion IPlugin section

        #region IDataConnectPlugin section

        /// <summary>
        /// Attach this plugin to the specified host.
        /// </summary>
        public void Attach(IDataConnectPluginHost host)
        {
            // Attach must come before Initialize, which throws InvalidOperationException while
            // _host is null.
            _host = host;
        }

        /// <summary>
        /// Detach this plugin from its host.
        /// </summary>
        public void Detach()
        {
            // After Detach, a new Initialize call throws until the plugin is attached again.
            _host = null;
        }

        protected IDataConnectPluginHost _host = null;
        public IDataConnectPluginHost Host
        {
            get
            {
                return _host;
            }
        }

        /// <summary>
        /// The host shows this control itself, so the generated table of editors is the whole user
        /// interface.
        /// </summary>
        public System.Windows.Forms.UserControl ClientControl
        {
            get
            {
                return this;
            }
        }

        #endregion IDataConnectPlugin section

        #endregion Generic Data Connect plugin wrapper routines

        #region IDataConnectConnectionPlugin

        /// <summary>
        /// Initialize the plugin to provide connection information for this provider.
        /// </summary>
        /// <param name="providerName">Unique name of the provider.</param>
        public void Initialize(string providerName)
        {
            // The host is checked before the name, and _providerName is assigned only after both
            // checks pass, so a rejected call keeps any earlier provider name.
            if (_host == null)
                throw new InvalidOperationException("Plugin has not been attached to a host.");

            if ((providerName == null) || (providerName.Length == 0))
                throw new ArgumentException("Invalid provider name specified.");

            // SetConnectionParametersToDefaults rebuilds every editor, so calling Initialize again
            // discards all values typed earlier.
            _providerName = providerName;

            //peek at the provider and grab the needed connection info
            SetConnectionParametersToDefaults();
        }

        protected string _providerName = null;
        public string ProviderName
        {
            get
            {
                return _providerName;
            }
        }

        /// <summary>
        /// Keyed by the provider's raw, case-sensitive property name; the values are the editors
        /// made by InitPropertyControlsFromConnection, and the table is cleared and refilled on
        /// every rebuild.
        /// </summary>
        protected Hashtable _propNameToCtrl = new Hashtable();
        /// <summary>
        /// Null until the first rebuild, so ConnectionParameterNames returns null before Initialize
        /// succeeds.
        /// </summary>
        protected string[] _propNames;
        public string[] ConnectionParameterNames
        {
            get
            {
                return _propNames;
            }
        }

        /// <summary>
        /// Returns the editor's current text even when the editor is disabled; a name with no
        /// editor gives null instead of throwing.
        /// </summary>
        public string GetConnectionParameter(string name)
        {
            if (_propNameToCtrl.ContainsKey(name))
            {
                Control control = (Control)_propNameToCtrl[name];
                return control.Text;
            }
            
            return null;
        }

        /// <summary>
        /// A name with no editor is ignored. Setting Text fires TextChanged, which refreshes the
        /// login button and, outside a rebuild, raises ParameterValueChangedEvent.
        /// </summary>
        public void SetConnectionParameter(string name, string value)
        {
            if (_propNameToCtrl.ContainsKey(name))
            {
                Control control = (Control)_propNameToCtrl[name];
                control.Text = value;
            }
        }

        /// <summary>
        /// Fails only when a mapped editor is null, or when an editor whose Tag marks it Required
        /// holds nothing but whitespace. Optional and untagged editors never fail it, and an empty
        /// map gives true. For example, a required editor holding "  " gives false.
        /// </summary>
        public bool ConnectionParametersValid
        {
            get
            {
                foreach (Control c in _propNameToCtrl.Values)
                {
                    if (c == null)
                    {
                        return false;
                    }
                    else
                    {
                        object t = c.Tag;
                        if (t != null)
                        {
                            if (t is FdoPropertyInfo)
                            {
                                FdoPropertyInfo info = (FdoPropertyInfo)t;
                                if (info.Required && c.Text.Trim().Length == 0)
                                    return false;
                            }
                        }
                    }
                }
                return true;
            }
        }

        /// <summary>
        /// Does nothing until a provider name is set. If the rebuild throws, the login button state
        /// is left as it was.
        /// </summary>
        public void SetConnectionParametersToDefaults()
        {
            if (!String.IsNullOrEmpty(_providerName))
            {
                InitializeFromProvider();
                UpdateButtonLoginState();
            }
        }

        /// <summary>
        /// Kept in each editor's Tag. Name is the raw property name that is reported as
        /// ParameterName, and Required is what ConnectionParametersValid checks.
        /// </summary>
        public class FdoPropertyInfo
        {
            public string Name;
            public bool Required = false;
            public bool Protected = false;

            public FdoPropertyInfo(string name)
            {
                Name = name;
            }
        }

        /// <summary>
        /// Raised for user edits, SetConnectionParameter calls and the reload after login, but not
        /// during the rebuild in InitializeFromProvider.
        /// </summary>
        public event ParameterValueChangedEventHandler ParameterValueChangedEvent;
        #endregion

        #region IDataConnectConnectionCredentials

        /// <summary>
        /// Matches parameter names case-insensitively: "username" or "name" sets the username
        /// parameter and "password" sets the password parameter. When several names match, the last
        /// one in provider order wins. Names with no match stay String.Empty, and the
        /// remember-password name is always empty. ConnectionParameterNames must be non-null, so
        /// this has to run after a rebuild, since foreach over null throws.
        /// </summary>
        protected void InitCredentialsSupport()
        {
            _credUsernameParam = _credPasswordParam = _credRememberParam = String.Empty;
            foreach(string param in ConnectionParameterNames)
            {
                if (0 == String.Compare(param, "username", true) ||
                    0 == String.Compare(param, "name", true)
                )
                {
                    _credUsernameParam = param;
                }
                if (0 == String.Compare(param, "password", true))
                {
                    _credPasswordParam = param;
                }
            }
        }

        /// <summary>
        /// Null until InitCredentialsSupport runs, and String.Empty afterwards if no parameter
        /// matched.
        /// </summary>
        protected string _credUsernameParam;
        public string UsernameParameterName { get { return _credUsernameParam; } }

        protected string _credPasswordParam;
        public string PasswordParameterName { get { return _credPasswordParam; } }

        protected string _credRememberParam;
        public string RememberPasswordParameterName { get { return _credRememberParam; } }

        /// <summary>
        /// The credentials form override is not supported: the getters always return false and the
        /// setter discards its value.
        /// </summary>
        public bool AllowCredentialsFormOverride { get { return false; } }
        public bool CredentialsFormOverridden
        {
            get { return false; }
            set { }
        }
        #endregion

        #region Dynamic controls/values

        /// <summary>
        /// Populate the control with the relevant connection info (editbox names and values)
        /// </summary>
        private void InitializeFromProvider()
        {
            // The error is held back so the layout and the event flag are restored before it is
            // rethrown.
            Exception theException = null;   // Catching exceptions here so we can restore panel state

            tableLayoutPanel1.SuspendLayout();
            // Events stay off during the rebuild so that loading values into the editors is not
            // reported to the host; the login button state is still recomputed on each text
            // change.
            PropertyValueChangedEventEnabled = false;   // nested within SuspendLayout of panel
            if (!String.IsNullOrEmpty(_providerName))
            {
                IConnection conn = null;
                try
                {
                    // Controls must be built before values are loaded, because
                    // InitPropertyValuesFromConnection looks up each editor by name and casts it.
                    // The connection is never opened here, so enumerable properties get no item
                    // list yet.
                    IConnectionManager connMgr = FeatureAccessManager.GetConnectionManager();
                     conn = connMgr.CreateConnection(_providerName);
                    InitPropertyControlsFromConnection(conn, tableLayoutPanel1);
                    InitPropertyValuesFromConnection(conn, tableLayoutPanel1);
                }
                catch (Exception e)
                {
                    Console.WriteLine(e.ToString());
                    theException = e;
                }

                // The connection is closed whether or not building the editors failed.
                if (conn != null)
                    conn.Close();
            }

            PropertyValueChangedEventEnabled = true;  // before ResumeLayout to avoid redundant layout pass
            tableLayoutPanel1.ResumeLayout();

            // Any failure, in creating the connection or in filling the table, is wrapped in a
            // localized message that includes the provider name. The table may be partly built
            // when this happens.
            if (theException != null)
            {
                string info = String.Format(Resources.GetString("Unable_To_Create_Connection_Format"), _providerName); 
                throw new Exception(info, theException);
            }

        }

        // Each conn. param. wants NN pixels, but the table only scales columns, so we create one grid row per parameter.
        /// <summary>
        /// Create a list of the relevant connection parameters using editbox controls in the embedded
        /// layout table. The control names are set to the parameter names and the caption is set from
        /// the localized name. The control refernced is added to the _propNameToCtrl hashtable so
        /// values can be retrieved by property name. The Tag of each control contains the FDO 
        /// metadata about the property (required, etc.) Also loads in the login button.
        /// </summary>
        /// <param name="conn"></param>
        /// <param name="tablePanel"></param>
        private void InitPropertyControlsFromConnection(IConnection conn, TableLayoutPanel tablePanel)
        {
            IConnectionPropertyDictionary connPD = conn.ConnectionInfo.ConnectionProperties;

            // Old editors are removed from the map and the table and then disposed, so any
            // reference kept from an earlier Initialize points at a disposed control.
            _propNameToCtrl.Clear();
            _propNames = connPD.PropertyNames;
            Control[] oldCtrls = new Control[tableLayoutPanel1.Controls.Count];
            tableLayoutPanel1.Controls.CopyTo(oldCtrls, 0);
            tableLayoutPanel1.Controls.Clear();
            foreach (Control oldCtrl in oldCtrls)
                oldCtrl.Dispose();
            // One row per property plus a final row for the login button, so 3 properties give 4
            // rows. With FixedSize growth, adding a control after every cell is full throws
            // instead of adding rows.
            tableLayoutPanel1.RowCount = _propNames.Length + 1;
            tableLayoutPanel1.RowStyles.Clear();
            int i;
            for (i = 0; i < tableLayoutPanel1.RowCount; i++)
                tableLayoutPanel1.RowStyles.Add(new RowStyle());
            tableLayoutPanel1.GrowStyle = TableLayoutPanelGrowStyle.FixedSize;

            int j = 0;
            foreach (string name in _propNames)
            {
                string localizedPropName = connPD.GetLocalizedName(name);
                Label label = new Label();
                label.Anchor = (AnchorStyles)((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Right);
                label.AutoSize = true;
                label.Location = new Point(3, 3);
                label.Margin = new Padding(3);
                // The row index is appended to the label name so that two properties with the same
                // localized name still get different label names; each editor takes the raw
                // property name.
                label.Name = localizedPropName + j.ToString();
                label.Size = new Size(100, 20);
                // Tab order runs label, then editor, row by row: row j's label gets 2j and its
                // editor 2j+1, so row 2 gives 4 and 5, and the button after N rows gets 2N.
                label.TabIndex = j * 2;
                label.Text = localizedPropName + ":";
                label.TextAlign = ContentAlignment.MiddleRight;
                tableLayoutPanel1.Controls.Add(label, 0, j);

                Control propCtrl = null;
                // Enumerable properties get a combo box whose items are filled later. Other
                // properties get a text box, masked with '*' when the provider marks them
                // protected; enumerable protected properties are not masked.
                bool isEnumerable = connPD.IsPropertyEnumerable(name);
                if (isEnumerable)
                {
                    ComboBox propCtrlEx = new ComboBox();
                    propCtrlEx.Anchor = (AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right);
                    propCtrlEx.FormattingEnabled = true;
                    propCtrlEx.Location = new Point(3, 3);
                    propCtrlEx.Name = name;
                    propCtrlEx.Size = new Size(100, 21);
                    propCtrlEx.TabIndex = j * 2 + 1;
                    propCtrl = propCtrlEx;
                }
                else
                {
                    TextBox propCtrlEx = new TextBox();
                    propCtrlEx.Anchor = (AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right);
                    propCtrlEx.Location = new Point(3, 3);
                    propCtrlEx.Name = name;
                    propCtrlEx.Size = new Size(100, 20);
                    propCtrlEx.TabIndex = j * 2 + 1;
                    if (connPD.IsPropertyProtected(name))
                    {
                        propCtrlEx.PasswordChar = '*';
                    }

                    propCtrl = propCtrlEx;
                }

                FdoPropertyInfo propInfo = new FdoPropertyInfo(name);
                propInfo.Protected = connPD.IsPropertyProtected(name);
                propInfo.Required = connPD.IsPropertyRequired(name);

                propCtrl.Tag = propInfo;

                // The Tag is set before the handler is attached, so any TextChanged that follows
                // can read the property name.
                propCtrl.TextChanged += new EventHandler(editorCtrl_TextChanged);
                _propNameToCtrl[name] = propCtrl;
                tableLayoutPanel1.Controls.Add(propCtrl, 1, j);

                j++;
            }
            // A new login button is made on every rebuild; the old one was disposed with the other
            // table controls.
            buttonLogin = new Button();
            buttonLogin.Anchor = (AnchorStyles)(AnchorStyles.Top | AnchorStyles.Right);
            buttonLogin.Location = new Point(3, 3);
            buttonLogin.Name = "buttonLogin";
            buttonLogin.Size = new Size(115, 23);
            buttonLogin.TabIndex = j * 2;
            buttonLogin.Text = Resources.GetString("Button_Login_Text");
            buttonLogin.UseVisualStyleBackColor = true;
            buttonLogin.Click += new EventHandler(buttonLogin_Click);
            tableLayoutPanel1.Controls.Add(buttonLogin, 1, j);
        }

        /// <summary>
        /// Null until the first rebuild, which is why UpdateButtonLoginState checks it.
        /// </summary>
        protected Button buttonLogin = null;

        /// <summary>
        /// Query the controls and populate them with values from the given connection.
        /// </summary>
        /// <param name="conn"></param>
        /// <param name="tablePanel"></param>
        private void InitPropertyValuesFromConnection(IConnection conn, TableLayoutPanel tablePanel)
        {
            // Every property name of conn must already have an editor in _propNameToCtrl, and
            // enumerable properties must map to a ComboBox.
            if (conn == null)
            {
                throw new ArgumentNullException();
            }

            IConnectionPropertyDictionary connPD = conn.ConnectionInfo.ConnectionProperties;

            int j = 0;
            foreach (string name in connPD.PropertyNames)
            {
                Control ctrl = (Control)_propNameToCtrl[name];
                string propVal = connPD.GetProperty(name);
                string propDef = connPD.GetPropertyDefault(name);

                string[] propList = new string[0]; //FDO query is lazy, but Ctrl.Add(range) takes arrays

                bool isEnumerable = connPD.IsPropertyEnumerable(name);
                if (isEnumerable)
                {
                    // Item lists are fetched only from a connection that is not closed. During
                    // Initialize the connection is never opened, so propList stays empty and each
                    // enumerable editor is disabled until a login succeeds. A closed connection
                    // also leaves any existing combo items in place.
                    if (conn.ConnectionState != ConnectionState.ConnectionState_Closed)
                    {
                        propList = connPD.EnumeratePropertyValues(name);
                        ComboBox cb = (ComboBox)ctrl;
                        cb.Items.Clear();
                        cb.Items.AddRange(propList);
                    }
                }

                // Selection rules: an enumerable property with no items is disabled; with one item
                // it takes that item; with several it takes the current value, else the default,
                // else the first item. A non-enumerable property takes the current value, else the
                // default, else "". For example, items {A, B} with an empty value and default B
                // give B.
                ctrl.Enabled = true;

                if (isEnumerable && propList.Length == 0)
                {
                    // buttonLogin_Click skips disabled editors, so these properties keep the
                    // provider's own setting on login.
                    ctrl.Enabled = false;
                }//Enumerable, SIZE 1 => set
                else if (isEnumerable && propList.Length == 1)
                {
                    ctrl.Text = propList[0];
                }//Enumerable, SIZE > 1 => select current value, else select a match on default, else 1st item.
                else if (isEnumerable && propList.Length > 1)
                {
                    if (!String.IsNullOrEmpty(propVal))
                    {
                        ctrl.Text = propVal;
                    } else if(!String.IsNullOrEmpty(propDef))
                    {
                        ctrl.Text = propDef;
                    } else
                    {
                        ctrl.Text = propList[0];
                    }
                }//Not enumerable or size is zero; But is non-empty...
                else if (!String.IsNullOrEmpty(propVal))
                {
                    ctrl.Text = propVal;    //might be empty string if not set...
                }
                else
                {
                    ctrl.Text = String.IsNullOrEmpty( propDef ) ? "" : propDef;
                }

                j++;
            }
        }

        /// <summary>
        /// Runs for every editor text change, including changes made by code. The login button is
        /// always refreshed; the event is raised only while the flag is on and someone has
        /// subscribed.
        /// </summary>
        void editorCtrl_TextChanged(object sender, EventArgs e)
        {
            UpdateButtonLoginState();

            if (_bPropertyValueChangedEventEnabled)
            {
                string propName = string.Empty;
                if (sender is Control &&
                    ((Control)sender).Tag is FdoPropertyInfo)
                {
                    FdoPropertyInfo theFdoPropInfo = (FdoPropertyInfo)((Control)sender).Tag;
                    propName = theFdoPropInfo.Name;
                }
                if (this.ParameterValueChangedEvent != null)
                    this.ParameterValueChangedEvent(this, new ParameterValueChangedEventArgs(propName));
            }
        }

        /// <summary>
        /// Switched off only around the rebuild in InitializeFromProvider.
        /// </summary>
        protected bool _bPropertyValueChangedEventEnabled = true;
        private bool PropertyValueChangedEventEnabled
        {
            get
            {
                return _bPropertyValueChangedEventEnabled;
            }

            set
            {
                _bPropertyValueChangedEventEnabled = value;
            }
        }

        /// <summary>
        /// Before the first rebuild there is no button, so this does nothing.
        /// </summary>
        private void UpdateButtonLoginState()
        {
            if (buttonLogin != null)
            {
                buttonLogin.Enabled = this.ConnectionParametersValid;
            }
        }

        /// <summary>
        /// Catch a button press on the login button, initialize and open a connection
        /// based on the connection parameters, populate the list with resulting values.
        /// Encapsulates Open/Connect()
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonLogin_Click(object sender, EventArgs e)
        {
            // Uses a new connection for each click. It copies the text of the enabled editors into
            // the new connection's property dictionary before opening it, because Open reads those
            // properties.
            IConnection conn = null;
            Cursor oldCursor = Cursor.Current;

            Cursor.Current = Cursors.WaitCursor;
            try
            {
                IConnectionManager connManager = FeatureAccessManager.GetConnectionManager();
                conn = connManager.CreateConnection(_providerName);
                IConnectionPropertyDictionary dict = conn.ConnectionInfo.ConnectionProperties;
                foreach (string propName in this.ConnectionParameterNames)
                {
                    //setting properties on the dictionary doesn't throw, and we don't know about hints yet, so make this conservative
                    if (_propNameToCtrl.ContainsKey(propName))
                    {
                        Control propCtrl = (Control)_propNameToCtrl[propName];
                        if (propCtrl.Enabled)
                        {
                            string propVal = GetConnectionParameter(propName);
                            dict.SetProperty(propName, propVal);
                        }
                    }
                }

                //connection needs to have properties before we can call Open(), hence intermediate step of creating a connection from the manager.
                ConnectionState cs = conn.Open();
                // A pending or open state counts as success. The editors are then reloaded from
                // the live connection, which is when enumerable item lists are filled and their
                // editors enabled.
                if (cs == ConnectionState.ConnectionState_Pending || cs == ConnectionState.ConnectionState_Open)
                {
                    InitPropertyValuesFromConnection(conn, tableLayoutPanel1);
                }
                else
                {
                    // Any other state shows a localized warning and leaves the editors unchanged.
                    MessageBox.Show(
                        Resources.GetString("Connection_Failed_Message"),
                        Resources.GetString("Connection_Failed_Title"),
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Warning);
                }
            }
            catch (Exception ex)
            {
                // Errors, including those from Open, are shown with the full exception text
                // instead of leaving the click handler.
                Console.WriteLine(ex.ToString());
                MessageBox.Show(
                    ex.ToString(),
                    Resources.GetString("Connection_Failed_Title"),
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Warning);
            }

            // The connection is closed after success or failure; the values read from it stay in
            // the editors.
            if (conn != null)
                conn.Close();

            // The cursor saved before the wait cursor is put back after success or failure.
            if (oldCursor != null)
                Cursor.Current = oldCursor;
        }

        #endregion
    }
}
