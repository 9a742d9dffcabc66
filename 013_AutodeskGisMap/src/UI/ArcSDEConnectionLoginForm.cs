/*
 * Shows a login dialog for a named connection, where the user picks Windows authentication or a
 * user name and password, and can optionally have the password remembered. Callers fill it through
 * the constructor or the properties. Every change to the text, the radio buttons or the
 * requirement flags runs EnableControls, which decides whether OK can be clicked and which inputs
 * can be edited. Leaving a text box runs a Validating handler that shows an error icon with a
 * localized message when a required value is blank. Clicking OK raises ValidateCredentials; a
 * handler that sets Cancel leaves DialogResult at None, otherwise the result is OK.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Resources;

namespace Autodesk.Gis.Map.UI
{
	/// <summary>
	/// Summary description for ArcSDEConnectionLoginForm.
	/// </summary>
	public class ArcSDEConnectionLoginForm : Form
	{
		#region Delegates
		//---------------------------------------------------------------------------	
		// Declare the ValidateCredentialsEventHandler delegate.  
		//---------------------------------------------------------------------------	
		public delegate void ValidateCredentialsEventHandler(
			object sender,
			ValidateCredentialsEventArgs e);
		#endregion

		#region Forms Controls
		private System.Windows.Forms.Label labelEnterCredentials;
		private System.Windows.Forms.Label labelUserName;
		private System.Windows.Forms.TextBox textBoxUserName;
		private System.Windows.Forms.Label labelPassword;
		private System.Windows.Forms.TextBox textBoxPassword;
		/// <summary>
		/// Holds the connection name; ConnectionName reads and writes this label's text directly,
		/// so no separate field stores it.
		/// </summary>
		private System.Windows.Forms.Label labelConnectionName;
		private System.Windows.Forms.CheckBox checkBoxRememberPassword;
		/// <summary>
		/// Two separate providers let the user name and the password each show their own error icon
		/// at the same time; both are created with the components container and disposed through
		/// it.
		/// </summary>
		private System.Windows.Forms.ErrorProvider errorProviderUserName;
		private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.ErrorProvider errorProviderPassword;
		/// <summary>
		/// These two radios share the form as their container, so checking one clears the other;
		/// each one's CheckedChanged reruns EnableControls.
		/// </summary>
		private System.Windows.Forms.RadioButton radioButtonWindowsAuth;
		private System.Windows.Forms.RadioButton radioButtonArcSDELogin;
		#endregion

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		#region Objects
		/// <summary>
		/// Private backing delegate for the public ValidateCredentials event; it stays null until a
		/// handler is added, which raise_ValidateCredentials checks before invoking.
		/// </summary>
		private event ValidateCredentialsEventHandler ValidateCredentialsEvent;
		#endregion

		#region Members
		/// <summary>
		/// EnableControls and the Validating handlers read these requirement flags; the setters for
		/// the first three rerun EnableControls so the OK button follows at once.
		/// </summary>
		protected bool _bRequireUserName;
		protected bool _bRequirePassword;
		protected bool _bRememberPasswordEnabled;
		protected bool _bValidateConnection;
		/// <summary>
		/// Created on first use by GetStringResource and reused afterwards.
		/// </summary>
		protected ResourceManager _ResourceMgr;
		#endregion

		#region Constructors and Destructor
		/// <summary>Constructor</summary>
		public ArcSDEConnectionLoginForm(
			String strConnectionName,
			String strUserName,
			String strPassword,
			bool bRememberPassword,
			bool bWindowsAuthentication,
			bool bValidateConnection)
		{
			//
			// Required for Windows Form Designer support
			//
			bool bAbort = false;
			// If any step throws before the flag is set at the end, the finally block calls the
			// base Dispose, releasing the partly built form before the exception propagates.
			try
			{
				InitializeComponent();
				// Initialize must follow InitializeComponent because it attaches handlers to
				// controls created there. It must also precede the assignments below because it
				// resets every flag, including _bValidateConnection, to true.
				Initialize();
				this.labelConnectionName.Text = strConnectionName;
				// Setting the text fires TextChanged, wired in Initialize, so EnableControls runs
				// on each assignment that changes the text; the explicit call further down covers
				// assignments that change nothing.
				this.textBoxUserName.Text = strUserName;
				this.textBoxPassword.Text = strPassword;
				this.checkBoxRememberPassword.Checked = bRememberPassword;
				// Checking a radio fires its CheckedChanged handler, which reruns EnableControls
				// against the new mode.
				if (bWindowsAuthentication)
				{
					this.radioButtonWindowsAuth.Checked = true;
				}
				else
				{
					this.radioButtonArcSDELogin.Checked = true;
				}
				_bValidateConnection = bValidateConnection;
				EnableControls();
				bAbort = true;
			}
			finally
			{
				if (!bAbort)
				{
					base.Dispose(true);
				}
			}
		} // ArcSDEConnectionLoginForm

		/// <summary>Constructor</summary>
		public ArcSDEConnectionLoginForm()
		{
			//
			// Required for Windows Form Designer support
			//
			bool bAbort = false;
			// Same guarded sequence as the other constructor, but no radio is checked here, so
			// both stay as InitializeComponent left them until a caller sets
			// WindowsAuthentication.
			try
			{
				InitializeComponent();
				Initialize();
				EnableControls();
				bAbort = true;
			}
			finally
			{
				if (!bAbort)
				{
					base.Dispose(true);
				}
			}
		} // ArcSDEConnectionLoginForm

		/// <summary>
		/// Disposes the designer container, which owns both error providers, and then the base
		/// form; the finally makes the base run even if the container's dispose throws. The
		/// finalizer path skips the container because other managed objects may already be gone.
		/// </summary>
		protected override void Dispose( bool bDisposing )
		{
			if( bDisposing )
			{
				try
				{
					if( components != null )
						components.Dispose();
				}
				finally
				{
					base.Dispose(true);
				}
			}
			else
			{
				base.Dispose(false);
			}
		}
		#endregion

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ArcSDEConnectionLoginForm));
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
			this.radioButtonArcSDELogin = new System.Windows.Forms.RadioButton();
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
			// radioButtonArcSDELogin
			// 
			resources.ApplyResources(this.radioButtonArcSDELogin, "radioButtonArcSDELogin");
			this.radioButtonArcSDELogin.Name = "radioButtonArcSDELogin";
			this.radioButtonArcSDELogin.TabStop = true;
			this.radioButtonArcSDELogin.UseVisualStyleBackColor = true;
			this.radioButtonArcSDELogin.CheckedChanged += new System.EventHandler(this.radioButtonArcSDE_CheckedChanged);
			// 
			// ArcSDEConnectionLoginForm
			// 
			this.AcceptButton = this.buttonOK;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.buttonCancel;
			this.Controls.Add(this.radioButtonArcSDELogin);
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
			this.Name = "ArcSDEConnectionLoginForm";
			((System.ComponentModel.ISupportInitialize)(this.errorProviderUserName)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.errorProviderPassword)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		#region Properties
		//---------------------------------------------------------------------------	
		// ConnectionName property
		//---------------------------------------------------------------------------	
		public String ConnectionName
		{
			set
			{
				this.labelConnectionName.Text = value;
			}
			get { return this.labelConnectionName.Text; }
		}

		//---------------------------------------------------------------------------	
		// UserName property
		//---------------------------------------------------------------------------	
		public String UserName
		{
			set
			{
				this.textBoxUserName.Text = value;
			}
			// Trimmed on read, so outer spaces never reach callers and a name of only spaces reads
			// as empty, which EnableControls relies on.
			get { return this.textBoxUserName.Text.Trim();}
		}

		//---------------------------------------------------------------------------	
		// Password property
		//---------------------------------------------------------------------------	
		public String Password
		{
			set
			{
				this.textBoxPassword.Text = value;
			}
			// Returned as typed. EnableControls and validation trim their own copy, so a password
			// of only spaces still counts as empty there.
			get { return this.textBoxPassword.Text;}
		}

		//---------------------------------------------------------------------------	
		// RememberPassword property
		//---------------------------------------------------------------------------	
		public bool RememberPassword
		{
			set
			{
				this.checkBoxRememberPassword.Checked = value;
			}
			get { return this.checkBoxRememberPassword.Checked;}
		}

		//---------------------------------------------------------------------------	
		// RequireUserName property
		//---------------------------------------------------------------------------	
		public bool RequireUserName 
		{ 
			set 
			{ 
				this._bRequireUserName = value;
				// Rerun so the OK button's state matches the new rule at once.
				EnableControls();
			} 
			get { return this._bRequireUserName;} 
		}

		//---------------------------------------------------------------------------	
		// RequirePassword property
		//---------------------------------------------------------------------------	
		public bool RequirePassword 
		{ 
			set 
			{ 
				this._bRequirePassword = value;
				// Requiring a password also forces the user name to be required, but clearing the
				// password rule leaves the user name alone. For example, setting true makes both
				// true; setting false afterwards gives RequirePassword false while RequireUserName
				// stays true.
				if (value) this._bRequireUserName = value;
				EnableControls();
			} 
			get { return this._bRequirePassword;} 
		}

		//---------------------------------------------------------------------------	
		// RememberPasswordEnabled property
		//---------------------------------------------------------------------------	
		public bool RememberPasswordEnabled 
		{ 
			set 
			{ 
				this._bRememberPasswordEnabled = value;
				EnableControls();
			} 
			get { return this._bRememberPasswordEnabled;} 
		}

		//---------------------------------------------------------------------------	
		// WindowsAuthentication property
		//---------------------------------------------------------------------------	
		public bool WindowsAuthentication
		{
			set
			{
				// Checking one radio unchecks the other, and their CheckedChanged handlers run
				// EnableControls even before the explicit call below.
				if (value)
				{
					this.radioButtonWindowsAuth.Checked = true;
				}
				else
				{
					this.radioButtonArcSDELogin.Checked = true;
				}
				EnableControls();
			}
			get { return this.radioButtonWindowsAuth.Checked; }
		}

		//---------------------------------------------------------------------------	
		// ValidateConnection property
		//---------------------------------------------------------------------------	
		public bool ValidateConnection
		{
			set
			{
				// Only stored; unlike the other flags, changing this one does not call
				// EnableControls.
				_bValidateConnection = value;
			}
			get { return _bValidateConnection; }
		}

		//---------------------------------------------------------------------------	
		// ValidateCredentialsEventHandler event handler
		//---------------------------------------------------------------------------	
		public event ValidateCredentialsEventHandler ValidateCredentials
		{
			add
			{
				ValidateCredentialsEvent += value;
			}
			remove
			{
				ValidateCredentialsEvent -= value;
			}
		}
			
		//---------------------------------------------------------------------------	
		// raise_ValidateCredentials method
		//---------------------------------------------------------------------------	
		protected void raise_ValidateCredentials(object sender,
			ValidateCredentialsEventArgs e)
		{
			// Every handler receives the same args object, so the Cancel value seen afterwards is
			// whatever the last writer left; with no handlers attached, Cancel stays false.
			if(ValidateCredentialsEvent != null)
				ValidateCredentialsEvent(sender, e);
		}
		#endregion

		#region Methods
		//---------------------------------------------------------------------------	
		// GetStringResource method
		//---------------------------------------------------------------------------
		public string GetStringResource(String key)
		{
			if (null == _ResourceMgr)
			{
				// Looks up resources under this base name in the assembly of the runtime type, so
				// a subclass declared elsewhere reads from its own assembly. GetString returns
				// null when the key is absent.
				_ResourceMgr = new ResourceManager ("Autodesk.Gis.Map.UI.AcMapManagedUIFormsControl", this.GetType().Assembly);
			}

			 return _ResourceMgr.GetString(key); 
		}

		//---------------------------------------------------------------------------	
		// Initialize method
		//---------------------------------------------------------------------------	
		protected void Initialize()
		{
			// Set defaults
			_bRequireUserName = true;
			// All four flags default to true, so a newly built form requires both fields and
			// allows the password to be remembered.
			_bRequirePassword = true;
			_bRememberPasswordEnabled = true;
			_bValidateConnection = true;

			// The icon alignment and two-pixel padding are keyed to the labels.
			this.errorProviderUserName.SetIconAlignment(this.labelUserName, ErrorIconAlignment.MiddleRight);
			this.errorProviderUserName.SetIconPadding(this.labelUserName, 2);

			this.errorProviderPassword.SetIconAlignment(this.labelPassword, ErrorIconAlignment.MiddleRight);
			this.errorProviderPassword.SetIconPadding(this.labelPassword, 2);

			// TextChanged keeps the OK button current on every keystroke, while Validating and
			// Validated run only when focus leaves a box.
			this.textBoxUserName.TextChanged += new System.EventHandler(Controls_TextChanged);
			this.textBoxPassword.TextChanged += new System.EventHandler(Controls_TextChanged);
			this.textBoxUserName.Validating += new System.ComponentModel.CancelEventHandler(textBoxUserName_Validating);
			this.textBoxUserName.Validated += new System.EventHandler(textBoxUserName_Validated);
			this.textBoxPassword.Validating += new System.ComponentModel.CancelEventHandler(textBoxPassword_Validating);
			this.textBoxPassword.Validated += new System.EventHandler(textBoxPassword_Validated);
		}

		//---------------------------------------------------------------------------	
		// EnableControls method
		//---------------------------------------------------------------------------	
		protected void EnableControls()
		{
			// Starts enabled, and only ArcSDE login mode can turn it off; with Windows
			// authentication, or with neither radio checked, OK stays clickable whatever the boxes
			// hold.
			bool bEnabled = true;
			if (this.radioButtonArcSDELogin.Checked && RequireUserName)
			{
				// UserName is already trimmed. With RequireUserName true, a box holding two spaces
				// gives length 0 and disables OK, while " a1 " gives length 2 and keeps it
				// enabled.
				bEnabled = UserName != null && UserName.Length >= 1 && bEnabled;
			}

			if (this.radioButtonArcSDELogin.Checked && RequirePassword)
			{
				// Each check is combined with the earlier result, so either missing value is
				// enough to disable OK.
				bEnabled = Password != null && Password.Trim().Length >= 1 && bEnabled;
			}

			this.buttonOK.Enabled = bEnabled;
			// The boxes can be edited only in ArcSDE login mode; under Windows authentication they
			// are disabled but keep their text, which UserName and Password still return.
			this.textBoxPassword.Enabled = this.radioButtonArcSDELogin.Checked;
			this.textBoxUserName.Enabled = this.radioButtonArcSDELogin.Checked;
			// Remember password needs both ArcSDE login mode and the RememberPasswordEnabled flag.
			this.checkBoxRememberPassword.Enabled = this.radioButtonArcSDELogin.Checked && RememberPasswordEnabled;
		}

		//---------------------------------------------------------------------------	
		// OnOk method
		//---------------------------------------------------------------------------	
		protected virtual void OnOk(EventArgs e)
		{
			// Starts true so that OK succeeds when no handler is attached.
			bool bSuccess = true;

			try
			{
				// Call subclass to make sure user name and password are valid.
				ValidateCredentialsEventArgs ve = new ValidateCredentialsEventArgs();
				raise_ValidateCredentials(this, ve);
				// A handler vetoes the login by setting Cancel to true.
				bSuccess = !ve.Cancel;
			}
			catch (NullReferenceException)
			{
				// A NullReferenceException thrown from a handler counts as a failed check instead
				// of escaping the click; other exceptions are not caught here.
				bSuccess = false;
			}
		
			// The OK button applies its own DialogResult before Click runs, so setting None here
			// overrides it and a modal dialog stays open for another try.
			if (bSuccess)
			{
				this.DialogResult = DialogResult.OK;
			}
			else
			{
				this.DialogResult = DialogResult.None;
			}
		}

		//---------------------------------------------------------------------------	
		// OnCancel method
		//---------------------------------------------------------------------------	
		protected virtual void OnCancel(EventArgs e)
		{
			// The Cancel button has CausesValidation turned off, so moving focus to it from an
			// empty required box shows no error icon first.
			this.DialogResult = DialogResult.Cancel;
		}

		//---------------------------------------------------------------------------	
		// Controls_TextChanged method
		//---------------------------------------------------------------------------	
		protected void Controls_TextChanged(object sender, EventArgs e)
		{
			EnableControls();
		}

		//---------------------------------------------------------------------------	
		// textBoxUserName_Validating method
		//---------------------------------------------------------------------------	
		protected void textBoxUserName_Validating(object sender, CancelEventArgs e)
		{
			// Only sets or clears the error icon and never sets e.Cancel, so focus can always
			// leave the box; the message comes from the keyed string resource.
			string userName = this.textBoxUserName.Text.Trim();
			if ( RequireUserName && userName.Length < 1)
				this.errorProviderUserName.SetError(this.textBoxUserName, GetStringResource("ArcSDEConnectionLoginForm.UserName.Required"));
			else
				this.errorProviderUserName.SetError(this.textBoxUserName, String.Empty);
		}

		//---------------------------------------------------------------------------	
		// textBoxUserName_Validated method
		//---------------------------------------------------------------------------	
		protected void textBoxUserName_Validated(object sender, EventArgs e)
		{
			// Runs after focus has left the box, refreshing the OK state once more.
			EnableControls();
		}

		//---------------------------------------------------------------------------	
		// textBoxPassword_Validating method
		//---------------------------------------------------------------------------	
		protected void textBoxPassword_Validating(object sender, CancelEventArgs e)
		{
			string password = this.textBoxPassword.Text.Trim();
			// Same rule as for the user name: a required box that is blank after trimming shows
			// the error, and anything else clears it with an empty string.
			if (RequirePassword && password.Length < 1)
				this.errorProviderPassword.SetError(this.textBoxPassword, GetStringResource("ArcSDEConnectionLoginForm.Password.Required"));
			else
				this.errorProviderPassword.SetError(this.textBoxPassword, String.Empty);
		}

		//---------------------------------------------------------------------------	
		// textBoxPassword_Validated method
		//---------------------------------------------------------------------------	
		protected void textBoxPassword_Validated(object sender, EventArgs e)
		{
			EnableControls();
		}

		//---------------------------------------------------------------------------	
		// buttonOK_Click method
		//---------------------------------------------------------------------------	
		protected void buttonOK_Click(object sender, EventArgs e)
		{
			// Goes through the virtual OnOk so subclasses can change what OK does.
			OnOk(e);
		}

		//---------------------------------------------------------------------------	
		// buttonCancel_Click method
		//---------------------------------------------------------------------------	
		protected void buttonCancel_Click(object sender, EventArgs e)
		{
			OnCancel(e);
		}

		/// <summary>
		/// Both radios route to EnableControls; when the mode switches, both fire CheckedChanged,
		/// so it runs twice.
		/// </summary>
		private void radioButtonWindowsAuth_CheckedChanged(object sender, System.EventArgs e)
		{
			EnableControls();
		}

		private void radioButtonArcSDE_CheckedChanged(object sender, System.EventArgs e)
		{
			EnableControls();
		}
		#endregion

		#region Subclasses
		//---------------------------------------------------------------------------	
		// ValidateCredentialsEventArgs class
		//---------------------------------------------------------------------------	
		public class ValidateCredentialsEventArgs : System.EventArgs
		{
			/// <summary>
			/// Starts false; only a ValidateCredentials handler changes it, and OnOk reads it after
			/// all handlers have run.
			/// </summary>
			private bool _Cancel;

			//---------------------------------------------------------------------------	
			// ValidateCredentialsEventArgs constructor
			//---------------------------------------------------------------------------	
			public ValidateCredentialsEventArgs()
			{
				_Cancel = false;
			}

			//---------------------------------------------------------------------------	
			// Cancel property
			//---------------------------------------------------------------------------	
			public bool Cancel
			{
				get { return _Cancel; }
				set { _Cancel = value; }
			}
		}
		#endregion
	}
}
