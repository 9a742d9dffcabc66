/*
 * Shows a login dialog that collects SQL Server credentials for a named connection, with a choice
 * between Windows authentication and a SQL Server login. Radio changes, keystrokes, field
 * validation and the Require, RememberPasswordEnabled and WindowsAuthentication setters all lead
 * to EnableControls. EnableControls turns the OK button on only when every required field is
 * non-blank, and only checks this for a SQL Server login. When OK is pressed, subscribers of
 * ValidateCredentials may veto the close; otherwise the dialog ends with DialogResult.OK.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Resources;

namespace Autodesk.Gis.Map.UI
{
    public class SQLServerSpatialConnectionLoginForm : Form
    {
        public delegate void ValidateCredentialsEventHandler(object sender, ValidateCredentialsEventArgs e);
        /// <summary>
        /// Passed to ValidateCredentials subscribers. Cancel starts false, and a subscriber sets it
        /// to true to keep the dialog open.
        /// </summary>
        public class ValidateCredentialsEventArgs : System.EventArgs
        {
            private bool _Cancel;
            public ValidateCredentialsEventArgs() 
            {
                _Cancel = false;
            }
            public Boolean Cancel
            {
                get { return _Cancel; }
                set { _Cancel = value; }
            }
        };

        /// <summary>
        /// Raised only from OnOk. With no subscriber the field is null, and OnOk relies on that.
        /// </summary>
        public event ValidateCredentialsEventHandler ValidateCredentials;

        private System.Windows.Forms.Label labelEnterCredentials;
        private System.Windows.Forms.Label labelUserName;
        private System.Windows.Forms.TextBox textBoxUserName;
        private System.Windows.Forms.Label labelPassword;
        private System.Windows.Forms.TextBox textBoxPassword;
        private System.Windows.Forms.Label labelConnectionName;
        private System.Windows.Forms.CheckBox checkBoxRememberPassword;
        private System.Windows.Forms.ErrorProvider errorProviderUserName;
        private System.Windows.Forms.Button buttonCancel;
        private System.Windows.Forms.Button buttonOK;
        private System.Windows.Forms.ErrorProvider errorProviderPassword;
        private System.Windows.Forms.RadioButton radioButtonWindowsAuth;
        private System.Windows.Forms.RadioButton radioButtonSQLServerLogin;
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// These three flags are set to true by Initialize, so by default a SQL Server login needs
        /// both fields.
        /// </summary>
        protected bool _bRequireUserName;
        protected bool _bRequirePassword;
        protected bool _bRememberPasswordEnabled;
        protected ResourceManager _ResourceMgr = null;

        /// <summary>
        /// If any step throws, bSuccessful stays false and the finally block disposes the
        /// half-built form before the exception propagates.
        /// </summary>
        public SQLServerSpatialConnectionLoginForm(String strConnectionName, String strUserName, String strPassword, bool bRememberPassword, bool bWindowsAuthentication)
        {
            bool bSuccessful = false;
            try
            {
                InitializeComponent();
                Initialize();
                labelConnectionName.Text = strConnectionName;
                textBoxUserName.Text = strUserName;
                textBoxPassword.Text = strPassword;
                checkBoxRememberPassword.Checked = bRememberPassword;
                // Checking one radio button raises its CheckedChanged handler, which already runs
                // EnableControls. The explicit call below also covers the case where the radio was
                // already checked.
                if (bWindowsAuthentication)
                {
                    radioButtonWindowsAuth.Checked = true;
                }
                else
                {
                    radioButtonSQLServerLogin.Checked = true;
                }
                EnableControls();
                bSuccessful = true;
            }
            finally
            {
                if (!bSuccessful)
                {
                    Dispose();
                }
            }
        }

        /// <summary>
        /// Leaves the fields, the connection label and the radio choice as the designer resources
        /// set them.
        /// </summary>
        public SQLServerSpatialConnectionLoginForm()
        {
            bool bSuccessful = false;
            try
            {
                InitializeComponent();
                Initialize();
                EnableControls();
                bSuccessful = true;
            }
            finally
            {
                if (!bSuccessful)
                {
                    Dispose();
                }
            }
        }

        /// <summary>
        /// components owns both ErrorProviders, so this releases them along with the form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SQLServerSpatialConnectionLoginForm));
            this.labelEnterCredentials = new System.Windows.Forms.Label();
            this.labelUserName = new System.Windows.Forms.Label();
            this.textBoxUserName = new System.Windows.Forms.TextBox();
            this.labelPassword = new System.Windows.Forms.Label();
            this.textBoxPassword = new System.Windows.Forms.TextBox();
            this.labelConnectionName = new System.Windows.Forms.Label();
            this.checkBoxRememberPassword = new System.Windows.Forms.CheckBox();
            this.errorProviderUserName = new System.Windows.Forms.ErrorProvider(this.components);
            this.buttonOK = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.errorProviderPassword = new System.Windows.Forms.ErrorProvider(this.components);
            this.radioButtonWindowsAuth = new System.Windows.Forms.RadioButton();
            this.radioButtonSQLServerLogin = new System.Windows.Forms.RadioButton();
            ((System.ComponentModel.ISupportInitialize)(this.errorProviderUserName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProviderPassword)).BeginInit();
            this.SuspendLayout();
            // 
            // labelEnterCredentials
            // 
            resources.ApplyResources(this.labelEnterCredentials, "labelEnterCredentials");
            this.labelEnterCredentials.Name = "labelEnterCredentials";
            // 
            // labelUserName
            // 
            resources.ApplyResources(this.labelUserName, "labelUserName");
            this.labelUserName.Name = "labelUserName";
            // 
            // textBoxUserName
            // 
            resources.ApplyResources(this.textBoxUserName, "textBoxUserName");
            this.textBoxUserName.Name = "textBoxUserName";
            // 
            // labelPassword
            // 
            resources.ApplyResources(this.labelPassword, "labelPassword");
            this.labelPassword.Name = "labelPassword";
            // 
            // textBoxPassword
            // 
            resources.ApplyResources(this.textBoxPassword, "textBoxPassword");
            this.textBoxPassword.Name = "textBoxPassword";
            this.textBoxPassword.UseSystemPasswordChar = true;
            // 
            // labelConnectionName
            // 
            resources.ApplyResources(this.labelConnectionName, "labelConnectionName");
            this.labelConnectionName.Name = "labelConnectionName";
            // 
            // checkBoxRememberPassword
            // 
            resources.ApplyResources(this.checkBoxRememberPassword, "checkBoxRememberPassword");
            this.checkBoxRememberPassword.Name = "checkBoxRememberPassword";
            this.checkBoxRememberPassword.UseVisualStyleBackColor = true;
            // 
            // errorProviderUserName
            // 
            this.errorProviderUserName.ContainerControl = this;
            // 
            // buttonOK
            // 
            resources.ApplyResources(this.buttonOK, "buttonOK");
            this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.buttonOK.Name = "buttonOK";
            this.buttonOK.UseVisualStyleBackColor = true;
            this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
            // 
            // buttonCancel
            // 
            resources.ApplyResources(this.buttonCancel, "buttonCancel");
            this.buttonCancel.CausesValidation = false;
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.UseVisualStyleBackColor = true;
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // errorProviderPassword
            // 
            this.errorProviderPassword.ContainerControl = this;
            // 
            // radioButtonWindowsAuth
            // 
            resources.ApplyResources(this.radioButtonWindowsAuth, "radioButtonWindowsAuth");
            this.radioButtonWindowsAuth.Name = "radioButtonWindowsAuth";
            this.radioButtonWindowsAuth.TabStop = true;
            this.radioButtonWindowsAuth.UseVisualStyleBackColor = true;
            this.radioButtonWindowsAuth.CheckedChanged += new System.EventHandler(this.radioButtonWindowsAuth_CheckedChanged);
            // 
            // radioButtonSQLServerLogin
            // 
            resources.ApplyResources(this.radioButtonSQLServerLogin, "radioButtonSQLServerLogin");
            this.radioButtonSQLServerLogin.Name = "radioButtonSQLServerLogin";
            this.radioButtonSQLServerLogin.TabStop = true;
            this.radioButtonSQLServerLogin.UseVisualStyleBackColor = true;
            this.radioButtonSQLServerLogin.CheckedChanged += new System.EventHandler(this.radioButtonSQLServer_CheckedChanged);
            // 
            // SQLServerSpatialConnectionLoginForm
            // 
            this.AcceptButton = this.buttonOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.buttonCancel;
            this.Controls.Add(this.radioButtonSQLServerLogin);
            this.Controls.Add(this.radioButtonWindowsAuth);
            this.Controls.Add(this.buttonCancel);
            this.Controls.Add(this.buttonOK);
            this.Controls.Add(this.checkBoxRememberPassword);
            this.Controls.Add(this.labelConnectionName);
            this.Controls.Add(this.textBoxPassword);
            this.Controls.Add(this.labelPassword);
            this.Controls.Add(this.textBoxUserName);
            this.Controls.Add(this.labelUserName);
            this.Controls.Add(this.labelEnterCredentials);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SQLServerSpatialConnectionLoginForm";
            ((System.ComponentModel.ISupportInitialize)(this.errorProviderUserName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProviderPassword)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        public String ConnectionName
        {
            set { labelConnectionName.Text = value; }
            get { return labelConnectionName.Text; }
        }
        public String UserName
        {
            set { textBoxUserName.Text = value; }
            // Trimmed on read, so "  sa " comes back as "sa", and an all-space name counts as
            // empty in EnableControls.
            get { return textBoxUserName.Text.Trim(); }
        }
        public String Password
        {
            set { textBoxPassword.Text = value; }
            // Returned as typed. EnableControls and validation trim their own copy, so a password
            // of only spaces still counts as empty there.
            get { return textBoxPassword.Text; }
        }
        public bool RememberPassword
        {
            set { checkBoxRememberPassword.Checked = value; }
            get { return checkBoxRememberPassword.Checked; }
        }
        /// <summary>
        /// Each setter calls EnableControls at once, so the OK button reflects the new rule without
        /// waiting for input.
        /// </summary>
        public bool RequireUserName
        {
            set
            {
                _bRequireUserName = value;
                EnableControls();
            }
            get
            {
                return _bRequireUserName;
            }
        }
        public bool RequirePassword
        {
            set
            {
                // Requiring a password also forces the user name to be required. Setting this to
                // false leaves RequireUserName unchanged.
                _bRequirePassword = value;
                if (value)
                {
                    _bRequireUserName = value;
                }
                EnableControls();
            }
            get
            {
                return _bRequirePassword;
            }
        }

        public bool RememberPasswordEnabled
        {
            set
            {
                _bRememberPasswordEnabled = value;
                EnableControls();
            }
            get
            {
                return _bRememberPasswordEnabled;
            }
        }

        /// <summary>
        /// The getter reads only the Windows radio, so it returns false when neither radio is
        /// checked.
        /// </summary>
        public bool WindowsAuthentication
        {
            set
            {
                if (value)
                {
                    radioButtonWindowsAuth.Checked = true;
                }
                else
                {
                    radioButtonSQLServerLogin.Checked = true;
                }
                EnableControls();
            }
            get
            {
                return radioButtonWindowsAuth.Checked;
            }
        }

        /// <summary>
        /// Creates the ResourceManager on first use, from the named base in this form's assembly,
        /// and caches it in _ResourceMgr. It supplies the error texts shown by validation.
        /// </summary>
        public String GetStringResource(String key)
        {
            if (null == _ResourceMgr)
            {
                _ResourceMgr = new ResourceManager("Autodesk.Gis.Map.UI.SelveRiaControl", this.GetType().Assembly);
            }
            return _ResourceMgr.GetString(key);
        }

        /// <summary>
        /// Must run after InitializeComponent, because it configures and hooks controls that
        /// InitializeComponent creates. The TextChanged hooks re-check the OK button on every
        /// keystroke.
        /// </summary>
        protected void Initialize()
        {
            _bRequireUserName = true;
            _bRequirePassword = true;
            _bRememberPasswordEnabled = true;
            errorProviderUserName.SetIconAlignment(labelUserName, ErrorIconAlignment.MiddleRight);
            errorProviderUserName.SetIconPadding(labelUserName, 2);
            errorProviderPassword.SetIconAlignment(labelPassword, ErrorIconAlignment.MiddleRight);
            errorProviderPassword.SetIconPadding(labelPassword, 2);

            textBoxUserName.TextChanged += new EventHandler(this.Controls_TextChanged);
            textBoxPassword.TextChanged += new EventHandler(this.Controls_TextChanged);

            textBoxUserName.Validating += new CancelEventHandler(this.textBoxUserName_Validating);
            textBoxUserName.Validated += new EventHandler(this.textBoxUserName_Validated);
            textBoxPassword.Validating += new CancelEventHandler(this.textBoxPassword_Validating);
            textBoxPassword.Validated += new EventHandler(this.textBoxPassword_Validated);
        }

        /// <summary>
        /// For example, with a SQL Server login, both fields required, user "sa" and password "
        /// ", the trimmed password is empty, so OK is disabled. With Windows authentication both
        /// checks are skipped and OK stays enabled.
        /// </summary>
        protected void EnableControls()
        {
            bool bEnabled = true;
            if (radioButtonSQLServerLogin.Checked && RequireUserName)
            {
                bEnabled = String.IsNullOrEmpty(UserName) ? false : bEnabled;
            }
            if (radioButtonSQLServerLogin.Checked && RequirePassword)
            {
                bEnabled = String.IsNullOrEmpty(Password.Trim()) ? false : bEnabled;
            }
            buttonOK.Enabled = bEnabled;
            // The credential boxes are usable only for a SQL Server login.
            textBoxPassword.Enabled = radioButtonSQLServerLogin.Checked;
            textBoxUserName.Enabled = radioButtonSQLServerLogin.Checked;
            // The remember box also needs RememberPasswordEnabled, so a caller can lock it off
            // even for a SQL Server login.
            checkBoxRememberPassword.Enabled = radioButtonSQLServerLogin.Checked && RememberPasswordEnabled;
        }

        /// <summary>
        /// bDirty starts true, so the close goes ahead unless a subscriber sets Cancel.
        /// </summary>
        protected virtual void OnOk(EventArgs e)
        {
            bool bDirty = true;
            try
            {
                // permit event subscribers to validate our data --
                // optionally cancel the close if they can't
                ValidateCredentialsEventArgs args = new ValidateCredentialsEventArgs();
                // When nothing is subscribed, invoking the null event throws
                // NullReferenceException. The catch below treats that as no veto.
                ValidateCredentials(this, args); // might throw our NullReferenceException;
                bDirty = (!args.Cancel);
            }
            catch (NullReferenceException) { }; // no listener for the ValidateCredentials event

            if (bDirty)
            {
                DialogResult = DialogResult.OK;
            }
            else
            {
                // The OK button has already set the form's result to OK by the time Click runs.
                // Resetting it to None keeps the dialog open for another try.
                DialogResult = DialogResult.None;
            }
        }

        /// <summary>
        /// The Cancel button has CausesValidation off, so clicking it while a box has focus skips
        /// the Validating checks.
        /// </summary>
        protected virtual void OnCancel(EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
        }

        protected void Controls_TextChanged(object sender, EventArgs e)
        {
            EnableControls();
        }

        /// <summary>
        /// Never sets e.Cancel, so focus may always leave the box. It only shows the "required"
        /// icon, or clears it by passing an empty string.
        /// </summary>
        protected void textBoxUserName_Validating(object sender, CancelEventArgs e)
        {
            String szUserName = textBoxUserName.Text.Trim();
            if (RequireUserName && (szUserName.Length < 1))
            {
                errorProviderUserName.SetError(textBoxUserName, GetStringResource("SQLServerSpatialConnectionLoginForm.UserName.Required"));
            }
            else
            {
                errorProviderUserName.SetError(textBoxUserName, String.Empty);
            }
        }

        /// <summary>
        /// Runs after Validating, which lets EnableControls pick up the final text once the user
        /// leaves the box.
        /// </summary>
        protected void textBoxUserName_Validated(Object sender, EventArgs e)
        {
            EnableControls();
        }

        /// <summary>
        /// Trims its own copy, so a password of spaces is flagged as missing when one is required.
        /// </summary>
        protected void textBoxPassword_Validating(Object sender, CancelEventArgs e)
        {
            String szPassword = textBoxPassword.Text.Trim();
            if (RequirePassword && (szPassword.Length < 1))
            {
                errorProviderPassword.SetError(textBoxPassword, GetStringResource("SQLServerSpatialConnectionLoginForm.Password.Required"));
            }
            else
            {
                errorProviderPassword.SetError(textBoxPassword, String.Empty);
            }
        }

        protected void textBoxPassword_Validated(Object sender, EventArgs e)
        {
            EnableControls();
        }

        #region Event Methods

        // OK button
        protected void buttonOK_Click(object sender, EventArgs e)
        {
            // OnOk and OnCancel are virtual, so a subclass can change what the buttons do without
            // re-hooking events.
            OnOk(e);
        }
        // Cancel button
        protected void buttonCancel_Click(object sender, EventArgs e)
        {
            OnCancel(e);
        }

        // Windows/SQLServer Authentication Radio Buttons - Windows
        private void radioButtonWindowsAuth_CheckedChanged(object sender, EventArgs e)
        {
            // Both radio handlers fire on any switch between the two modes, so the inputs and the
            // OK button follow the chosen mode.
            EnableControls();
        }

        // Windows/SQLServer Authentication Radio Buttons - SQLServer
        private void radioButtonSQLServer_CheckedChanged(object sender, EventArgs e)
        {
            EnableControls();
        }

        #endregion
    }
}
