/*
 * Shows a fixed dialog that collects a user name and password for a named connection, with a
 * remember-password checkbox. Each constructor builds the controls, sets default rules through
 * Initialize, fills in the given values and runs EnableControls, disposing the form if any step
 * throws. The require flags are shared state: EnableControls reads them to enable OK only when
 * required fields are non-blank, and the Validating handlers read them to show error icons.
 * Clicking OK raises ValidateCredentials, and a subscriber that sets Cancel keeps the dialog open.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using System.Resources;
using SCG = System.Collections.Generic;

namespace Autodesk.Gis.Map.UI
{
    public class ConnectionLoginForm : System.Windows.Forms.Form
    {
        // Private data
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
        /// <summary>
        /// Owns both error providers, so disposing it in Dispose releases them.
        /// </summary>
        private System.ComponentModel.IContainer components;

        // Public events
        public event ValidateCredentialsEventHandler ValidateCredentials = null;

        public class ValidateCredentialsEventArgs : System.EventArgs
        {
            public ValidateCredentialsEventArgs()
            {
                // Defaults to accepting, so with no subscribers the dialog closes with OK.
                _Cancel = false;
            }

            public bool Cancel
            {
                get { return _Cancel; }
                set { _Cancel = value; }
            }

            private bool _Cancel;
        }

        public delegate void ValidateCredentialsEventHandler(object sender, ValidateCredentialsEventArgs e);


        // Protected data
        protected bool _bRequireUserName;
        protected bool _bRequirePassword;
        protected bool _bRememberPasswordEnabled;
        protected bool _bValidateConnection;
        /// <summary>
        /// Null until GetStringResource first needs it.
        /// </summary>
        protected ResourceManager _ResourceMgr;


        public ConnectionLoginForm(String strConnectionName, 
                                   String strUserName, 
                                   String strPassword, 
                                   Boolean bRememberPassword,
                                   Boolean bValidateConnection)
        {
            // Stays false until every step succeeds; the finally block then disposes the
            // half-built form, and the exception still propagates to the caller.
            Boolean bConstructSuccess = false;

            try
            {
                InitializeComponent();
                // Must follow InitializeComponent, because it attaches handlers to the controls
                // created there and resets the require flags to true.
                Initialize();

                // Fill in the existing values
                labelConnectionName.Text = strConnectionName;
                // The handlers are attached by now, so these assignments raise TextChanged and
                // rerun EnableControls.
                textBoxUserName.Text = strUserName;
                textBoxPassword.Text = strPassword;
                checkBoxRememberPassword.Checked = bRememberPassword;
                _bValidateConnection = bValidateConnection;

                // Set enabled state of all controls
                EnableControls();

                bConstructSuccess = true;
            }
            finally
            {
                if (!bConstructSuccess)
                    base.Dispose(true);
            }
        }

        public ConnectionLoginForm(String strConnectionName, 
                                   String strUserName, 
                                   String strPassword, 
                                   Boolean bRememberPassword)
        {
            Boolean bConstructSuccess = false;

            try
            {
                InitializeComponent();
                Initialize();

                // Fill in the existing values
                labelConnectionName.Text = strConnectionName;
                textBoxUserName.Text = strUserName;
                textBoxPassword.Text = strPassword;
                checkBoxRememberPassword.Checked = bRememberPassword;
                // This overload always turns connection validation on.
                _bValidateConnection = true;

                // Set enabled state of all controls
                EnableControls();

                bConstructSuccess = true;
            }
            finally
            {
                if (!bConstructSuccess)
                    base.Dispose(true);
            }
        }

        public ConnectionLoginForm()
        {
            Boolean bConstructSuccess = false;

            try
            {
                InitializeComponent();
                // Keeps the text the designer resources give the boxes, so EnableControls normally
                // disables OK here until both fields hold text.
                Initialize();

                // Set enabled state of all controls
                EnableControls();

                bConstructSuccess = true;
            }
            finally
            {
                if (!bConstructSuccess)
                    base.Dispose(true);
            }
        }

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                // The finally makes base.Dispose run even if disposing the component container
                // throws.
                try
                {
                    if (components != null)
                        components.Dispose();
                }
                finally
                {
                    base.Dispose(true);
                }
            }
            else
                base.Dispose(false);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ConnectionLoginForm));
            labelEnterCredentials = new System.Windows.Forms.Label();
            labelUserName = new System.Windows.Forms.Label();
            textBoxUserName = new System.Windows.Forms.TextBox();
            labelPassword = new System.Windows.Forms.Label();
            textBoxPassword = new System.Windows.Forms.TextBox();
            labelConnectionName = new System.Windows.Forms.Label();
            checkBoxRememberPassword = new System.Windows.Forms.CheckBox();
            errorProviderUserName = new System.Windows.Forms.ErrorProvider(components);
            buttonOK = new System.Windows.Forms.Button();
            buttonCancel = new System.Windows.Forms.Button();
            errorProviderPassword = new System.Windows.Forms.ErrorProvider(components);
            ((System.ComponentModel.ISupportInitialize)(errorProviderUserName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(errorProviderPassword)).BeginInit();
            SuspendLayout();
            // 
            // labelEnterCredentials
            // 
            resources.ApplyResources(labelEnterCredentials, "labelEnterCredentials");
            labelEnterCredentials.Name = "labelEnterCredentials";
            // 
            // labelUserName
            // 
            resources.ApplyResources(labelUserName, "labelUserName");
            labelUserName.Name = "labelUserName";
            // 
            // textBoxUserName
            // 
            resources.ApplyResources(textBoxUserName, "textBoxUserName");
            textBoxUserName.Name = "textBoxUserName";
            // 
            // labelPassword
            // 
            resources.ApplyResources(labelPassword, "labelPassword");
            labelPassword.Name = "labelPassword";
            // 
            // textBoxPassword
            // 
            resources.ApplyResources(textBoxPassword, "textBoxPassword");
            textBoxPassword.Name = "textBoxPassword";
            textBoxPassword.UseSystemPasswordChar = true;
            // 
            // labelConnectionName
            // 
            resources.ApplyResources(labelConnectionName, "labelConnectionName");
            labelConnectionName.Name = "labelConnectionName";
            // 
            // checkBoxRememberPassword
            // 
            resources.ApplyResources(checkBoxRememberPassword, "checkBoxRememberPassword");
            checkBoxRememberPassword.Name = "checkBoxRememberPassword";
            checkBoxRememberPassword.UseVisualStyleBackColor = true;
            // 
            // errorProviderUserName
            // 
            errorProviderUserName.ContainerControl = this;
            // 
            // buttonOK
            // 
            resources.ApplyResources(buttonOK, "buttonOK");
            buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            buttonOK.Name = "buttonOK";
            buttonOK.UseVisualStyleBackColor = true;
            buttonOK.Click += new System.EventHandler(buttonOK_Click);
            // 
            // buttonCancel
            // 
            resources.ApplyResources(buttonCancel, "buttonCancel");
            buttonCancel.CausesValidation = false;
            buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            buttonCancel.Name = "buttonCancel";
            buttonCancel.UseVisualStyleBackColor = true;
            buttonCancel.Click += new System.EventHandler(buttonCancel_Click);
            // 
            // errorProviderPassword
            // 
            errorProviderPassword.ContainerControl = this;
            // 
            // ConnectionLoginForm
            // 
            AcceptButton = buttonOK;
            resources.ApplyResources(this, "$this");
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            CancelButton = buttonCancel;
            Controls.Add(buttonCancel);
            Controls.Add(buttonOK);
            Controls.Add(checkBoxRememberPassword);
            Controls.Add(labelConnectionName);
            Controls.Add(textBoxPassword);
            Controls.Add(labelPassword);
            Controls.Add(textBoxUserName);
            Controls.Add(labelUserName);
            Controls.Add(labelEnterCredentials);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "ConnectionLoginForm";
            ((System.ComponentModel.ISupportInitialize)(errorProviderUserName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(errorProviderPassword)).EndInit();
            ResumeLayout(false);
            PerformLayout();

        }
        #endregion


        //
        // Public properties
        //
        public String ConnectionName
        {
            get { return labelConnectionName.Text; }
            set { labelConnectionName.Text = value; }
        }

        public String UserName
        {
            // Trimmed, so " bob " reads back as "bob" and a name of only spaces reads as empty.
            get { return textBoxUserName.Text.Trim(); }
            set { textBoxUserName.Text = value; }
        }

        public String Password
        {
            // Returned as typed. EnableControls and validation trim their own copy, so a password
            // of only spaces still counts as empty there.
            get { return textBoxPassword.Text; }
            set { textBoxPassword.Text = value; }
        }

        public Boolean RememberPassword
        {
            get { return checkBoxRememberPassword.Checked; }
            set { checkBoxRememberPassword.Checked = value; }
        }

        public Boolean RequireUserName
        {
            get { return _bRequireUserName; }
            set 
            { 
                // EnableControls reruns so the OK button reflects the new rule at once.
                _bRequireUserName = value;
                EnableControls();
            }
        }

        public Boolean RequirePassword
        {
            get { return _bRequirePassword; }
            set 
            { 
                // Setting false clears only the password rule; the user name rule keeps its
                // current value.
                _bRequirePassword = value;

                // If a password is required, then username must be
                if (value)
                    _bRequireUserName = value;

                EnableControls();
            }
        }

        public Boolean RememberPasswordEnabled
        {
            get { return _bRememberPasswordEnabled; }
            set 
            { 
                _bRememberPasswordEnabled = value;
                EnableControls();
            }
        }

        public Boolean ValidateConnection
        {
            get { return _bValidateConnection; }
            // Only stored; changing it does not call EnableControls.
            set { _bValidateConnection = value; }
        }


        //
        // Protected methods
        //
        public String GetStringResource(String key)
        {
            // Created on first call and reused; the base name and this form's assembly select the
            // resource table, and GetString returns null for an absent key.
            if (null == _ResourceMgr)
            {

                // Create a resource manager using the assembly name for the
                // resource file and the type of this object
                _ResourceMgr = new ResourceManager("Autodesk.Gis.Map.UI.AcMapManagedUIFormsControl", this.GetType().Assembly);
            }

            return _ResourceMgr.GetString(key);
        }

        protected void Initialize()
        {
            // Initialize protected data
            _bRequireUserName = true;
            _bRequirePassword = true;
            _bRememberPasswordEnabled = true;
            _bValidateConnection = true;

            // Setup error providers
            errorProviderUserName.SetIconAlignment(labelUserName, ErrorIconAlignment.MiddleRight);
            errorProviderUserName.SetIconPadding(labelUserName, 2);
            errorProviderPassword.SetIconAlignment(labelPassword, ErrorIconAlignment.MiddleRight);
            errorProviderPassword.SetIconPadding(labelPassword, 2);

            // Setup event handlers
            textBoxUserName.TextChanged += new EventHandler(this.Controls_TextChanged);
            // TextChanged keeps OK current on each keystroke, while Validated reruns
            // EnableControls after focus leaves a box.
            textBoxPassword.TextChanged += new EventHandler(this.Controls_TextChanged);
            textBoxUserName.Validating += new CancelEventHandler(this.textBoxUserName_Validating);
            textBoxUserName.Validated += new EventHandler(this.textBoxUserName_Validated);
            textBoxPassword.Validating += new CancelEventHandler(this.textBoxPassword_Validating);
            textBoxPassword.Validated += new EventHandler(this.textBoxPassword_Validated);
        }

        protected void EnableControls()
        {
            // Starts true and is ANDed with each required check; e.g. both fields required, user
            // "bob" and password "   " give false, so OK stays disabled.
            Boolean bEnableOk = true;

            // If username is required, check that it has something entered in it
            if (RequireUserName)
                bEnableOk &= !String.IsNullOrEmpty(UserName);

            // If password is required, check that it has something entered in it
            if (RequirePassword)
                bEnableOk &= !String.IsNullOrEmpty(Password.Trim());

            // Enable OK button
            buttonOK.Enabled = bEnableOk;

            // Enable remember password checkbox
            checkBoxRememberPassword.Enabled = _bRememberPasswordEnabled;
        }

        protected virtual void OnOk(System.EventArgs e)
        {
            Boolean bValidated = true;

            // Validate connection
            try
            {
                ValidateCredentialsEventArgs validateCredentialsArgs = new ValidateCredentialsEventArgs();

                // Copied to a local so the null check and the call use the same delegate list.
                ValidateCredentialsEventHandler handler = ValidateCredentials;
                if (handler != null)
                    handler(this, validateCredentialsArgs);

                bValidated &= !validateCredentialsArgs.Cancel;
            }
            catch (NullReferenceException)
            {
                // A NullReferenceException from a subscriber counts as rejection; any other
                // exception propagates out of the click.
                bValidated = false;
            }

            // The OK button applies its own DialogResult.OK before Click handlers run, so
            // assigning None here is what keeps the modal dialog open after a rejection.
            if (bValidated)
                DialogResult = DialogResult.OK;
            else
                DialogResult = DialogResult.None;
        }

        protected virtual void OnCancel(System.EventArgs e)
        {
            // Assigning Cancel closes a modal dialog; the Cancel button does not cause validation,
            // so empty required fields never block it.
            DialogResult = DialogResult.Cancel;
        }

        protected void Controls_TextChanged(Object sender, EventArgs e)
        {
            EnableControls();
        }

        protected void textBoxUserName_Validating(Object sender, CancelEventArgs e)
        {
            // Trimmed so a name of only spaces counts as missing.
            String strUserName = textBoxUserName.Text.Trim();

            // Validate username
            if (RequireUserName && strUserName.Length < 1)
            {
                errorProviderUserName.SetError(textBoxUserName, 
                                               GetStringResource("ConnectionLoginForm.UserName.Required"));
            }
            else
            {
                // An empty message clears any icon shown earlier.
                errorProviderUserName.SetError(textBoxUserName, String.Empty);
            }
        }

        protected void textBoxUserName_Validated(Object sender, EventArgs e)
        {
            EnableControls();
        }

        protected void textBoxPassword_Validating(Object sender, CancelEventArgs e)
        {
            // Same rule as the user name: spaces alone count as missing, and the error icon never
            // blocks the focus change.
            String strPassword = textBoxPassword.Text.Trim();

            // Validate password
            if (RequirePassword && strPassword.Length < 1)
            {
                errorProviderPassword.SetError(textBoxPassword, 
                                               GetStringResource("ConnectionLoginForm.Password.Required"));
            }
            else
            {
                errorProviderPassword.SetError(textBoxPassword, String.Empty);
            }
        }

        protected void textBoxPassword_Validated(Object sender, EventArgs e)
        {
            // Runs because Validating never cancels, so OK is rechecked each time focus leaves the
            // password box.
            EnableControls();
        }

        protected void buttonOK_Click(Object sender, EventArgs e)
        {
            // Runs after the button has already set DialogResult.OK, letting OnOk override it.
            OnOk(e);
        }

        protected void buttonCancel_Click(Object sender, EventArgs e)
        {
            OnCancel(e);
        }
    }
}
