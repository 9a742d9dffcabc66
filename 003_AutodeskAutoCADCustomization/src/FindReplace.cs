/*
 * A two-tab Windows Forms dialog: a Find pane and a Find>Replace pane whose paired controls are
 * kept equal by handlers that copy each change to the twin control. When the user clicks a button,
 * the searched and replacement strings are pushed to the front of static history lists that every
 * instance shares, all three combos are reloaded from them, and an Action is raised to the owner
 * through EventHandler. The owner reads FindText, ReplaceText, IgnoreCase and RestrictToCui,
 * writes results back with showInfo, and calls allowReplace when its selection changes. Button
 * states are recomputed from the typed text, that permission and the read-only flag. The static
 * Instance holds the most recently constructed dialog until closing or Reset clears it.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;

#pragma warning disable 1591

namespace Autodesk.AutoCAD.Customization
{
  /// <summary>
  /// Define the dialog operations Find and Find>Replace
  /// </summary>
  public class FindReplace : System.Windows.Forms.Form
  {

    #region Private data members

    /// <summary>
    /// Singleton object used so that only one instance of this dialog is created. 
    /// </summary>
    private static FindReplace m_instance = null;

    /// <summary>
    /// Flag frequently checked to set state of Replace and Replace All buttons. This can turn on and off
    /// depending on whether the user selection higlights are enabled.
    /// </summary>
    private bool m_replaceAllowed;

    /// <summary>
    /// Entire file is read-only. This means we can disable the Replace buttons even after we have selected something. Do not enable
    /// the Find button though as we don't want to interfere with Find's ability to expose this read-only state.
    /// </summary>
    private bool m_cuiReadOnly;

    /// <summary>
    /// Strings previously searched for, most recent first. Shared by the Find and Replace panes.
    /// </summary>
    private static ArrayList m_previousFind = new ArrayList();

    /// <summary>
    /// Strings previously used as replacement text, most recent first.
    /// </summary>
    private static ArrayList m_previousReplace = new ArrayList();

    #endregion

    #region Public types
    /// <summary>
    /// Indicate which CUI type to search. RestrictToCui handles the CUI checkbox as well as the drop down list of CUIs.
    /// </summary>
    public enum RestrictTo
    {
      /// <summary>
      /// All is returned whenever the restrict checkbox is unchecked; the other three values are
      /// reached from combo indices 0, 1 and 2 plus one, so index 1 gives 2, which is Enterprise.
      /// </summary>
      All,
      Main,
      Enterprise,
      Partial
    }

    /// <summary>
    /// Define the different actions the client of this dialog sets up and invokes using OnEvent.
    /// </summary>
    public enum Action
    {
      /// <summary>
      /// Find is raised by both Find buttons, FindCommand by buttonFindCommand, and Replace and
      /// ReplaceAll by the Replace pane buttons.
      /// </summary>
      Find,
      FindCommand,
      Replace,
      ReplaceAll,
      /// <summary>
      /// Raised by findTextChanged each time the search text or its chosen history entry changes,
      /// after both result labels have been cleared.
      /// </summary>
      Restart
    }

    /// <summary>
    /// Signature of the handlers notified when the user requests an action.
    /// </summary>
    /// <param name="from">The dialog raising the event.</param>
    /// <param name="action">The requested action.</param>
    public delegate void EventDelegate(object from, Action action);
    #endregion

    #region Windows Form Designer generated code
    /// <summary>
    /// Controls whose names end in R sit on the Replace tab and are mirrored from their Find tab
    /// counterparts by the event handlers below.
    /// </summary>
    private System.Windows.Forms.TabControl tabControl1;
    private System.Windows.Forms.TabPage tabFind;
    private System.Windows.Forms.Label label1;
    private System.Windows.Forms.Button btnFind;
    private System.Windows.Forms.Button btnClose;
    private System.Windows.Forms.TabPage tabReplace;
    private System.Windows.Forms.Button btnFindR;
    private System.Windows.Forms.CheckBox chkRestrictR;
    private System.Windows.Forms.Button btnReplaceAll;
    private System.Windows.Forms.Button btnReplace;
    private System.Windows.Forms.Label label3;
    private System.Windows.Forms.Label label2;
    private System.Windows.Forms.CheckBox chkRestrict;
    private System.Windows.Forms.Button btnCloseR;
    private System.Windows.Forms.ComboBox comboBoxRestrictR;
    private System.Windows.Forms.ComboBox comboBoxRestrict;
    private System.Windows.Forms.Label labelResult;
    private System.Windows.Forms.Label labelResultR;
    private System.Windows.Forms.CheckBox checkBoxIgnoreCaseR;
    private System.Windows.Forms.CheckBox checkBoxIgnoreCase;
    private NoLookupComboBox comboBoxFind;
    private NoLookupComboBox comboBoxFindR;
    private NoLookupComboBox comboBoxReplace;
    private System.Windows.Forms.Button buttonFindCommand;
    /// <summary>
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.Container components = null;

    /// <summary>
    /// Default constructor. Records this dialog as the singleton instance, builds the layout and
    /// sets the initial state of the controls.
    /// </summary>
    /// <param name="replace">True if we are looking for the Find>Replace dialog, false if we are only interested in finding commands.</param>
    /// <param name="commandName">Non-empty if what we are looking for is a command name.</param>
    /// <param name="restrictToEnabled">True if the checkboxes restricting the search to one CUI type are to be enabled.</param>
    /// <param name="cuiReadOnly">Entire file is read-only. This means we can disable the Replace buttons even after we have selected something. Do not enable the Find button though as we don't want to interfere with Find's ability to expose this read-only state.</param>
    public FindReplace(bool replace, string commandName, bool restrictToEnabled, bool cuiReadOnly)
    {
      // Any earlier instance is overwritten, not closed; Instance returns this dialog until
      // closedHandler or Reset clears it.
      m_instance  = this;

      // Required for Windows Form Designer support
      //
      InitializeComponent();

      // Stays false until the owner calls allowReplace, so Replace and Replace All start disabled
      // whatever text is typed.
      m_replaceAllowed  = false;
      m_cuiReadOnly     = cuiReadOnly;

      // InitializeComponent made the Find tab's buttons the Accept and Cancel buttons, so they are
      // re-pointed here when the Replace tab is shown first.
      if (replace) {
        tabControl1.SelectedTab = tabReplace;
        setCancelButton();
      }

      // History is loaded before any text is set, so the drop-downs list strings searched in
      // earlier dialogs.
      processHistory();

      // Assigning the texts fires comboBoxFind_TextChanged, which runs findTextChanged and
      // disables buttonFindCommand, so it must be enabled after these assignments. The Restart
      // raised by that call reaches no one, because nothing is subscribed yet.
      if (commandName != null && 0 < commandName.Length) {
        comboBoxFind.Text     = commandName;
        comboBoxFindR.Text    = commandName;
        buttonFindCommand.Enabled   = true;
      }
      else {
        // With no command name, both Find buttons wait for text to be typed.
        buttonFindCommand.Enabled   = false;
        btnFind.Enabled       = false;
        btnFindR.Enabled      = false;
      }

      // The restrict combos stay disabled until a restrict checkbox is checked; both checkboxes
      // start unchecked.
      comboBoxRestrict.Enabled  = false;
      comboBoxRestrictR.Enabled = false;
      chkRestrict.Enabled       = restrictToEnabled;
      chkRestrictR.Enabled      = restrictToEnabled;
      chkRestrict.Checked       = false;
      chkRestrictR.Checked      = false;

      ShowInTaskbar       = false;

      // Activated fires every time the dialog becomes active, so the caret returns to the find box
      // each time. Closed unlinks the dialog from its owner and clears the singleton.
      Activated           += new EventHandler(setInitialFocus);
      Closed              += new EventHandler(closedHandler);
    }

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose( bool disposing )
    {
      // When the dialog is disposed without its Closed event having run, it is still the
      // registered instance, so the owner unlinking and Reset are done here. After a normal close,
      // Reset has already cleared m_instance and this is skipped.
      if (m_instance == this) {
        closedHandler(this, null);
      }

      if( disposing )
      {
        if(components != null)
        {
          components.Dispose();
        }
      }
      base.Dispose( disposing );
    }

    /// <summary>
    /// Define the dialog graphic configuration.
    /// </summary>
    private void InitializeComponent()
    {
      System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(FindReplace));
      this.tabControl1 = new System.Windows.Forms.TabControl();
      this.tabFind = new System.Windows.Forms.TabPage();
      this.buttonFindCommand = new System.Windows.Forms.Button();
      this.comboBoxFind = new NoLookupComboBox();
      this.checkBoxIgnoreCase = new System.Windows.Forms.CheckBox();
      this.labelResult = new System.Windows.Forms.Label();
      this.comboBoxRestrict = new System.Windows.Forms.ComboBox();
      this.btnClose = new System.Windows.Forms.Button();
      this.btnFind = new System.Windows.Forms.Button();
      this.chkRestrict = new System.Windows.Forms.CheckBox();
      this.label1 = new System.Windows.Forms.Label();
      this.tabReplace = new System.Windows.Forms.TabPage();
      this.comboBoxReplace = new NoLookupComboBox();
      this.comboBoxFindR = new NoLookupComboBox();
      this.checkBoxIgnoreCaseR = new System.Windows.Forms.CheckBox();
      this.labelResultR = new System.Windows.Forms.Label();
      this.comboBoxRestrictR = new System.Windows.Forms.ComboBox();
      this.btnCloseR = new System.Windows.Forms.Button();
      this.btnFindR = new System.Windows.Forms.Button();
      this.chkRestrictR = new System.Windows.Forms.CheckBox();
      this.btnReplaceAll = new System.Windows.Forms.Button();
      this.btnReplace = new System.Windows.Forms.Button();
      this.label3 = new System.Windows.Forms.Label();
      this.label2 = new System.Windows.Forms.Label();
      this.tabControl1.SuspendLayout();
      this.tabFind.SuspendLayout();
      this.tabReplace.SuspendLayout();
      this.SuspendLayout();
      // 
      // tabControl1
      // 
      this.tabControl1.AccessibleDescription = resources.GetString("tabControl1.AccessibleDescription");
      this.tabControl1.AccessibleName = resources.GetString("tabControl1.AccessibleName");
      this.tabControl1.Alignment = ((System.Windows.Forms.TabAlignment)(resources.GetObject("tabControl1.Alignment")));
      this.tabControl1.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("tabControl1.Anchor")));
      this.tabControl1.Appearance = ((System.Windows.Forms.TabAppearance)(resources.GetObject("tabControl1.Appearance")));
      this.tabControl1.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("tabControl1.BackgroundImage")));
      this.tabControl1.Controls.Add(this.tabFind);
      this.tabControl1.Controls.Add(this.tabReplace);
      this.tabControl1.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("tabControl1.Dock")));
      this.tabControl1.Enabled = ((bool)(resources.GetObject("tabControl1.Enabled")));
      this.tabControl1.Font = ((System.Drawing.Font)(resources.GetObject("tabControl1.Font")));
      this.tabControl1.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("tabControl1.ImeMode")));
      this.tabControl1.ItemSize = ((System.Drawing.Size)(resources.GetObject("tabControl1.ItemSize")));
      this.tabControl1.Location = ((System.Drawing.Point)(resources.GetObject("tabControl1.Location")));
      this.tabControl1.Name = "tabControl1";
      this.tabControl1.Padding = ((System.Drawing.Point)(resources.GetObject("tabControl1.Padding")));
      this.tabControl1.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("tabControl1.RightToLeft")));
      this.tabControl1.SelectedIndex = 0;
      this.tabControl1.ShowToolTips = ((bool)(resources.GetObject("tabControl1.ShowToolTips")));
      this.tabControl1.Size = ((System.Drawing.Size)(resources.GetObject("tabControl1.Size")));
      this.tabControl1.TabIndex = ((int)(resources.GetObject("tabControl1.TabIndex")));
      this.tabControl1.Text = resources.GetString("tabControl1.Text");
      this.tabControl1.Visible = ((bool)(resources.GetObject("tabControl1.Visible")));
      this.tabControl1.SelectedIndexChanged += new System.EventHandler(this.tabControl1_SelectedIndexChanged);
      // 
      // tabFind
      // 
      this.tabFind.AccessibleDescription = resources.GetString("tabFind.AccessibleDescription");
      this.tabFind.AccessibleName = resources.GetString("tabFind.AccessibleName");
      this.tabFind.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("tabFind.Anchor")));
      this.tabFind.AutoScroll = ((bool)(resources.GetObject("tabFind.AutoScroll")));
      this.tabFind.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("tabFind.AutoScrollMargin")));
      this.tabFind.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("tabFind.AutoScrollMinSize")));
      this.tabFind.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("tabFind.BackgroundImage")));
      this.tabFind.Controls.Add(this.buttonFindCommand);
      this.tabFind.Controls.Add(this.comboBoxFind);
      this.tabFind.Controls.Add(this.checkBoxIgnoreCase);
      this.tabFind.Controls.Add(this.labelResult);
      this.tabFind.Controls.Add(this.comboBoxRestrict);
      this.tabFind.Controls.Add(this.btnClose);
      this.tabFind.Controls.Add(this.btnFind);
      this.tabFind.Controls.Add(this.chkRestrict);
      this.tabFind.Controls.Add(this.label1);
      this.tabFind.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("tabFind.Dock")));
      this.tabFind.Enabled = ((bool)(resources.GetObject("tabFind.Enabled")));
      this.tabFind.Font = ((System.Drawing.Font)(resources.GetObject("tabFind.Font")));
      this.tabFind.ImageIndex = ((int)(resources.GetObject("tabFind.ImageIndex")));
      this.tabFind.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("tabFind.ImeMode")));
      this.tabFind.Location = ((System.Drawing.Point)(resources.GetObject("tabFind.Location")));
      this.tabFind.Name = "tabFind";
      this.tabFind.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("tabFind.RightToLeft")));
      this.tabFind.Size = ((System.Drawing.Size)(resources.GetObject("tabFind.Size")));
      this.tabFind.TabIndex = ((int)(resources.GetObject("tabFind.TabIndex")));
      this.tabFind.Text = resources.GetString("tabFind.Text");
      this.tabFind.ToolTipText = resources.GetString("tabFind.ToolTipText");
      this.tabFind.Visible = ((bool)(resources.GetObject("tabFind.Visible")));
      // 
      // buttonFindCommand
      // 
      this.buttonFindCommand.AccessibleDescription = resources.GetString("buttonFindCommand.AccessibleDescription");
      this.buttonFindCommand.AccessibleName = resources.GetString("buttonFindCommand.AccessibleName");
      this.buttonFindCommand.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("buttonFindCommand.Anchor")));
      this.buttonFindCommand.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("buttonFindCommand.BackgroundImage")));
      this.buttonFindCommand.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("buttonFindCommand.Dock")));
      this.buttonFindCommand.Enabled = ((bool)(resources.GetObject("buttonFindCommand.Enabled")));
      this.buttonFindCommand.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("buttonFindCommand.FlatStyle")));
      this.buttonFindCommand.Font = ((System.Drawing.Font)(resources.GetObject("buttonFindCommand.Font")));
      this.buttonFindCommand.Image = ((System.Drawing.Image)(resources.GetObject("buttonFindCommand.Image")));
      this.buttonFindCommand.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("buttonFindCommand.ImageAlign")));
      this.buttonFindCommand.ImageIndex = ((int)(resources.GetObject("buttonFindCommand.ImageIndex")));
      this.buttonFindCommand.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("buttonFindCommand.ImeMode")));
      this.buttonFindCommand.Location = ((System.Drawing.Point)(resources.GetObject("buttonFindCommand.Location")));
      this.buttonFindCommand.Name = "buttonFindCommand";
      this.buttonFindCommand.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("buttonFindCommand.RightToLeft")));
      this.buttonFindCommand.Size = ((System.Drawing.Size)(resources.GetObject("buttonFindCommand.Size")));
      this.buttonFindCommand.TabIndex = ((int)(resources.GetObject("buttonFindCommand.TabIndex")));
      this.buttonFindCommand.Text = resources.GetString("buttonFindCommand.Text");
      this.buttonFindCommand.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("buttonFindCommand.TextAlign")));
      this.buttonFindCommand.Visible = ((bool)(resources.GetObject("buttonFindCommand.Visible")));
      this.buttonFindCommand.Click += new System.EventHandler(this.buttonFindCommand_Click);
      // 
      // comboBoxFind
      // 
      this.comboBoxFind.AccessibleDescription = resources.GetString("comboBoxFind.AccessibleDescription");
      this.comboBoxFind.AccessibleName = resources.GetString("comboBoxFind.AccessibleName");
      this.comboBoxFind.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("comboBoxFind.Anchor")));
      this.comboBoxFind.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("comboBoxFind.BackgroundImage")));
      this.comboBoxFind.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("comboBoxFind.Dock")));
      this.comboBoxFind.Enabled = ((bool)(resources.GetObject("comboBoxFind.Enabled")));
      this.comboBoxFind.Font = ((System.Drawing.Font)(resources.GetObject("comboBoxFind.Font")));
      this.comboBoxFind.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("comboBoxFind.ImeMode")));
      this.comboBoxFind.IntegralHeight = ((bool)(resources.GetObject("comboBoxFind.IntegralHeight")));
      this.comboBoxFind.ItemHeight = ((int)(resources.GetObject("comboBoxFind.ItemHeight")));
      this.comboBoxFind.Location = ((System.Drawing.Point)(resources.GetObject("comboBoxFind.Location")));
      this.comboBoxFind.MaxDropDownItems = ((int)(resources.GetObject("comboBoxFind.MaxDropDownItems")));
      this.comboBoxFind.MaxLength = ((int)(resources.GetObject("comboBoxFind.MaxLength")));
      this.comboBoxFind.Name = "comboBoxFind";
      this.comboBoxFind.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("comboBoxFind.RightToLeft")));
      this.comboBoxFind.Size = ((System.Drawing.Size)(resources.GetObject("comboBoxFind.Size")));
      this.comboBoxFind.TabIndex = ((int)(resources.GetObject("comboBoxFind.TabIndex")));
      this.comboBoxFind.Text = resources.GetString("comboBoxFind.Text");
      this.comboBoxFind.Visible = ((bool)(resources.GetObject("comboBoxFind.Visible")));
      this.comboBoxFind.TextChanged += new System.EventHandler(this.comboBoxFind_TextChanged);
      this.comboBoxFind.SelectedIndexChanged += new System.EventHandler(this.comboBoxFind_SelectedIndexChanged);
      // 
      // checkBoxIgnoreCase
      // 
      this.checkBoxIgnoreCase.AccessibleDescription = resources.GetString("checkBoxIgnoreCase.AccessibleDescription");
      this.checkBoxIgnoreCase.AccessibleName = resources.GetString("checkBoxIgnoreCase.AccessibleName");
      this.checkBoxIgnoreCase.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("checkBoxIgnoreCase.Anchor")));
      this.checkBoxIgnoreCase.Appearance = ((System.Windows.Forms.Appearance)(resources.GetObject("checkBoxIgnoreCase.Appearance")));
      this.checkBoxIgnoreCase.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("checkBoxIgnoreCase.BackgroundImage")));
      this.checkBoxIgnoreCase.CheckAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxIgnoreCase.CheckAlign")));
      this.checkBoxIgnoreCase.Checked = true;
      this.checkBoxIgnoreCase.CheckState = System.Windows.Forms.CheckState.Checked;
      this.checkBoxIgnoreCase.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("checkBoxIgnoreCase.Dock")));
      this.checkBoxIgnoreCase.Enabled = ((bool)(resources.GetObject("checkBoxIgnoreCase.Enabled")));
      this.checkBoxIgnoreCase.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("checkBoxIgnoreCase.FlatStyle")));
      this.checkBoxIgnoreCase.Font = ((System.Drawing.Font)(resources.GetObject("checkBoxIgnoreCase.Font")));
      this.checkBoxIgnoreCase.Image = ((System.Drawing.Image)(resources.GetObject("checkBoxIgnoreCase.Image")));
      this.checkBoxIgnoreCase.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxIgnoreCase.ImageAlign")));
      this.checkBoxIgnoreCase.ImageIndex = ((int)(resources.GetObject("checkBoxIgnoreCase.ImageIndex")));
      this.checkBoxIgnoreCase.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("checkBoxIgnoreCase.ImeMode")));
      this.checkBoxIgnoreCase.Location = ((System.Drawing.Point)(resources.GetObject("checkBoxIgnoreCase.Location")));
      this.checkBoxIgnoreCase.Name = "checkBoxIgnoreCase";
      this.checkBoxIgnoreCase.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("checkBoxIgnoreCase.RightToLeft")));
      this.checkBoxIgnoreCase.Size = ((System.Drawing.Size)(resources.GetObject("checkBoxIgnoreCase.Size")));
      this.checkBoxIgnoreCase.TabIndex = ((int)(resources.GetObject("checkBoxIgnoreCase.TabIndex")));
      this.checkBoxIgnoreCase.Text = resources.GetString("checkBoxIgnoreCase.Text");
      this.checkBoxIgnoreCase.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxIgnoreCase.TextAlign")));
      this.checkBoxIgnoreCase.Visible = ((bool)(resources.GetObject("checkBoxIgnoreCase.Visible")));
      this.checkBoxIgnoreCase.CheckedChanged += new System.EventHandler(this.checkBoxIgnoreCase_CheckedChanged);
      // 
      // labelResult
      // 
      this.labelResult.AccessibleDescription = resources.GetString("labelResult.AccessibleDescription");
      this.labelResult.AccessibleName = resources.GetString("labelResult.AccessibleName");
      this.labelResult.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelResult.Anchor")));
      this.labelResult.AutoSize = ((bool)(resources.GetObject("labelResult.AutoSize")));
      this.labelResult.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelResult.Dock")));
      this.labelResult.Enabled = ((bool)(resources.GetObject("labelResult.Enabled")));
      this.labelResult.Font = ((System.Drawing.Font)(resources.GetObject("labelResult.Font")));
      this.labelResult.Image = ((System.Drawing.Image)(resources.GetObject("labelResult.Image")));
      this.labelResult.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelResult.ImageAlign")));
      this.labelResult.ImageIndex = ((int)(resources.GetObject("labelResult.ImageIndex")));
      this.labelResult.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelResult.ImeMode")));
      this.labelResult.Location = ((System.Drawing.Point)(resources.GetObject("labelResult.Location")));
      this.labelResult.Name = "labelResult";
      this.labelResult.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelResult.RightToLeft")));
      this.labelResult.Size = ((System.Drawing.Size)(resources.GetObject("labelResult.Size")));
      this.labelResult.TabIndex = ((int)(resources.GetObject("labelResult.TabIndex")));
      this.labelResult.Text = resources.GetString("labelResult.Text");
      this.labelResult.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelResult.TextAlign")));
      this.labelResult.Visible = ((bool)(resources.GetObject("labelResult.Visible")));
      // 
      // comboBoxRestrict
      // 
      this.comboBoxRestrict.AccessibleDescription = resources.GetString("comboBoxRestrict.AccessibleDescription");
      this.comboBoxRestrict.AccessibleName = resources.GetString("comboBoxRestrict.AccessibleName");
      this.comboBoxRestrict.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("comboBoxRestrict.Anchor")));
      this.comboBoxRestrict.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("comboBoxRestrict.BackgroundImage")));
      this.comboBoxRestrict.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("comboBoxRestrict.Dock")));
      this.comboBoxRestrict.Enabled = ((bool)(resources.GetObject("comboBoxRestrict.Enabled")));
      this.comboBoxRestrict.Font = ((System.Drawing.Font)(resources.GetObject("comboBoxRestrict.Font")));
      this.comboBoxRestrict.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("comboBoxRestrict.ImeMode")));
      this.comboBoxRestrict.IntegralHeight = ((bool)(resources.GetObject("comboBoxRestrict.IntegralHeight")));
      this.comboBoxRestrict.ItemHeight = ((int)(resources.GetObject("comboBoxRestrict.ItemHeight")));
      this.comboBoxRestrict.Items.AddRange(new object[] {
      resources.GetString("comboBoxRestrict.Items"),
      resources.GetString("comboBoxRestrict.Items1"),
      resources.GetString("comboBoxRestrict.Items2")});
      this.comboBoxRestrict.Location = ((System.Drawing.Point)(resources.GetObject("comboBoxRestrict.Location")));
      this.comboBoxRestrict.MaxDropDownItems = ((int)(resources.GetObject("comboBoxRestrict.MaxDropDownItems")));
      this.comboBoxRestrict.MaxLength = ((int)(resources.GetObject("comboBoxRestrict.MaxLength")));
      this.comboBoxRestrict.Name = "comboBoxRestrict";
      this.comboBoxRestrict.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("comboBoxRestrict.RightToLeft")));
      this.comboBoxRestrict.Size = ((System.Drawing.Size)(resources.GetObject("comboBoxRestrict.Size")));
      this.comboBoxRestrict.TabIndex = ((int)(resources.GetObject("comboBoxRestrict.TabIndex")));
      this.comboBoxRestrict.Text = resources.GetString("comboBoxRestrict.Text");
      this.comboBoxRestrict.Visible = ((bool)(resources.GetObject("comboBoxRestrict.Visible")));
      this.comboBoxRestrict.SelectedIndexChanged += new System.EventHandler(this.comboBoxRestrict_SelectedIndexChanged);
      // 
      // btnClose
      // 
      this.btnClose.AccessibleDescription = resources.GetString("btnClose.AccessibleDescription");
      this.btnClose.AccessibleName = resources.GetString("btnClose.AccessibleName");
      this.btnClose.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("btnClose.Anchor")));
      this.btnClose.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("btnClose.BackgroundImage")));
      this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.btnClose.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("btnClose.Dock")));
      this.btnClose.Enabled = ((bool)(resources.GetObject("btnClose.Enabled")));
      this.btnClose.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("btnClose.FlatStyle")));
      this.btnClose.Font = ((System.Drawing.Font)(resources.GetObject("btnClose.Font")));
      this.btnClose.Image = ((System.Drawing.Image)(resources.GetObject("btnClose.Image")));
      this.btnClose.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("btnClose.ImageAlign")));
      this.btnClose.ImageIndex = ((int)(resources.GetObject("btnClose.ImageIndex")));
      this.btnClose.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("btnClose.ImeMode")));
      this.btnClose.Location = ((System.Drawing.Point)(resources.GetObject("btnClose.Location")));
      this.btnClose.Name = "btnClose";
      this.btnClose.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("btnClose.RightToLeft")));
      this.btnClose.Size = ((System.Drawing.Size)(resources.GetObject("btnClose.Size")));
      this.btnClose.TabIndex = ((int)(resources.GetObject("btnClose.TabIndex")));
      this.btnClose.Text = resources.GetString("btnClose.Text");
      this.btnClose.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("btnClose.TextAlign")));
      this.btnClose.Visible = ((bool)(resources.GetObject("btnClose.Visible")));
      this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
      // 
      // btnFind
      // 
      this.btnFind.AccessibleDescription = resources.GetString("btnFind.AccessibleDescription");
      this.btnFind.AccessibleName = resources.GetString("btnFind.AccessibleName");
      this.btnFind.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("btnFind.Anchor")));
      this.btnFind.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("btnFind.BackgroundImage")));
      this.btnFind.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("btnFind.Dock")));
      this.btnFind.Enabled = ((bool)(resources.GetObject("btnFind.Enabled")));
      this.btnFind.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("btnFind.FlatStyle")));
      this.btnFind.Font = ((System.Drawing.Font)(resources.GetObject("btnFind.Font")));
      this.btnFind.Image = ((System.Drawing.Image)(resources.GetObject("btnFind.Image")));
      this.btnFind.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("btnFind.ImageAlign")));
      this.btnFind.ImageIndex = ((int)(resources.GetObject("btnFind.ImageIndex")));
      this.btnFind.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("btnFind.ImeMode")));
      this.btnFind.Location = ((System.Drawing.Point)(resources.GetObject("btnFind.Location")));
      this.btnFind.Name = "btnFind";
      this.btnFind.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("btnFind.RightToLeft")));
      this.btnFind.Size = ((System.Drawing.Size)(resources.GetObject("btnFind.Size")));
      this.btnFind.TabIndex = ((int)(resources.GetObject("btnFind.TabIndex")));
      this.btnFind.Text = resources.GetString("btnFind.Text");
      this.btnFind.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("btnFind.TextAlign")));
      this.btnFind.Visible = ((bool)(resources.GetObject("btnFind.Visible")));
      this.btnFind.Click += new System.EventHandler(this.btnFind_Click);
      // 
      // chkRestrict
      // 
      this.chkRestrict.AccessibleDescription = resources.GetString("chkRestrict.AccessibleDescription");
      this.chkRestrict.AccessibleName = resources.GetString("chkRestrict.AccessibleName");
      this.chkRestrict.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("chkRestrict.Anchor")));
      this.chkRestrict.Appearance = ((System.Windows.Forms.Appearance)(resources.GetObject("chkRestrict.Appearance")));
      this.chkRestrict.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("chkRestrict.BackgroundImage")));
      this.chkRestrict.CheckAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("chkRestrict.CheckAlign")));
      this.chkRestrict.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("chkRestrict.Dock")));
      this.chkRestrict.Enabled = ((bool)(resources.GetObject("chkRestrict.Enabled")));
      this.chkRestrict.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("chkRestrict.FlatStyle")));
      this.chkRestrict.Font = ((System.Drawing.Font)(resources.GetObject("chkRestrict.Font")));
      this.chkRestrict.Image = ((System.Drawing.Image)(resources.GetObject("chkRestrict.Image")));
      this.chkRestrict.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("chkRestrict.ImageAlign")));
      this.chkRestrict.ImageIndex = ((int)(resources.GetObject("chkRestrict.ImageIndex")));
      this.chkRestrict.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("chkRestrict.ImeMode")));
      this.chkRestrict.Location = ((System.Drawing.Point)(resources.GetObject("chkRestrict.Location")));
      this.chkRestrict.Name = "chkRestrict";
      this.chkRestrict.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("chkRestrict.RightToLeft")));
      this.chkRestrict.Size = ((System.Drawing.Size)(resources.GetObject("chkRestrict.Size")));
      this.chkRestrict.TabIndex = ((int)(resources.GetObject("chkRestrict.TabIndex")));
      this.chkRestrict.Text = resources.GetString("chkRestrict.Text");
      this.chkRestrict.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("chkRestrict.TextAlign")));
      this.chkRestrict.Visible = ((bool)(resources.GetObject("chkRestrict.Visible")));
      this.chkRestrict.CheckedChanged += new System.EventHandler(this.chkRestrict_CheckedChanged);
      // 
      // label1
      // 
      this.label1.AccessibleDescription = resources.GetString("label1.AccessibleDescription");
      this.label1.AccessibleName = resources.GetString("label1.AccessibleName");
      this.label1.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("label1.Anchor")));
      this.label1.AutoSize = ((bool)(resources.GetObject("label1.AutoSize")));
      this.label1.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("label1.Dock")));
      this.label1.Enabled = ((bool)(resources.GetObject("label1.Enabled")));
      this.label1.Font = ((System.Drawing.Font)(resources.GetObject("label1.Font")));
      this.label1.Image = ((System.Drawing.Image)(resources.GetObject("label1.Image")));
      this.label1.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("label1.ImageAlign")));
      this.label1.ImageIndex = ((int)(resources.GetObject("label1.ImageIndex")));
      this.label1.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("label1.ImeMode")));
      this.label1.Location = ((System.Drawing.Point)(resources.GetObject("label1.Location")));
      this.label1.Name = "label1";
      this.label1.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("label1.RightToLeft")));
      this.label1.Size = ((System.Drawing.Size)(resources.GetObject("label1.Size")));
      this.label1.TabIndex = ((int)(resources.GetObject("label1.TabIndex")));
      this.label1.Text = resources.GetString("label1.Text");
      this.label1.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("label1.TextAlign")));
      this.label1.Visible = ((bool)(resources.GetObject("label1.Visible")));
      // 
      // tabReplace
      // 
      this.tabReplace.AccessibleDescription = resources.GetString("tabReplace.AccessibleDescription");
      this.tabReplace.AccessibleName = resources.GetString("tabReplace.AccessibleName");
      this.tabReplace.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("tabReplace.Anchor")));
      this.tabReplace.AutoScroll = ((bool)(resources.GetObject("tabReplace.AutoScroll")));
      this.tabReplace.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("tabReplace.AutoScrollMargin")));
      this.tabReplace.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("tabReplace.AutoScrollMinSize")));
      this.tabReplace.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("tabReplace.BackgroundImage")));
      this.tabReplace.Controls.Add(this.comboBoxReplace);
      this.tabReplace.Controls.Add(this.comboBoxFindR);
      this.tabReplace.Controls.Add(this.checkBoxIgnoreCaseR);
      this.tabReplace.Controls.Add(this.labelResultR);
      this.tabReplace.Controls.Add(this.comboBoxRestrictR);
      this.tabReplace.Controls.Add(this.btnCloseR);
      this.tabReplace.Controls.Add(this.btnFindR);
      this.tabReplace.Controls.Add(this.chkRestrictR);
      this.tabReplace.Controls.Add(this.btnReplaceAll);
      this.tabReplace.Controls.Add(this.btnReplace);
      this.tabReplace.Controls.Add(this.label3);
      this.tabReplace.Controls.Add(this.label2);
      this.tabReplace.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("tabReplace.Dock")));
      this.tabReplace.Enabled = ((bool)(resources.GetObject("tabReplace.Enabled")));
      this.tabReplace.Font = ((System.Drawing.Font)(resources.GetObject("tabReplace.Font")));
      this.tabReplace.ImageIndex = ((int)(resources.GetObject("tabReplace.ImageIndex")));
      this.tabReplace.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("tabReplace.ImeMode")));
      this.tabReplace.Location = ((System.Drawing.Point)(resources.GetObject("tabReplace.Location")));
      this.tabReplace.Name = "tabReplace";
      this.tabReplace.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("tabReplace.RightToLeft")));
      this.tabReplace.Size = ((System.Drawing.Size)(resources.GetObject("tabReplace.Size")));
      this.tabReplace.TabIndex = ((int)(resources.GetObject("tabReplace.TabIndex")));
      this.tabReplace.Text = resources.GetString("tabReplace.Text");
      this.tabReplace.ToolTipText = resources.GetString("tabReplace.ToolTipText");
      this.tabReplace.Visible = ((bool)(resources.GetObject("tabReplace.Visible")));
      // 
      // comboBoxReplace
      // 
      this.comboBoxReplace.AccessibleDescription = resources.GetString("comboBoxReplace.AccessibleDescription");
      this.comboBoxReplace.AccessibleName = resources.GetString("comboBoxReplace.AccessibleName");
      this.comboBoxReplace.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("comboBoxReplace.Anchor")));
      this.comboBoxReplace.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("comboBoxReplace.BackgroundImage")));
      this.comboBoxReplace.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("comboBoxReplace.Dock")));
      this.comboBoxReplace.Enabled = ((bool)(resources.GetObject("comboBoxReplace.Enabled")));
      this.comboBoxReplace.Font = ((System.Drawing.Font)(resources.GetObject("comboBoxReplace.Font")));
      this.comboBoxReplace.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("comboBoxReplace.ImeMode")));
      this.comboBoxReplace.IntegralHeight = ((bool)(resources.GetObject("comboBoxReplace.IntegralHeight")));
      this.comboBoxReplace.ItemHeight = ((int)(resources.GetObject("comboBoxReplace.ItemHeight")));
      this.comboBoxReplace.Location = ((System.Drawing.Point)(resources.GetObject("comboBoxReplace.Location")));
      this.comboBoxReplace.MaxDropDownItems = ((int)(resources.GetObject("comboBoxReplace.MaxDropDownItems")));
      this.comboBoxReplace.MaxLength = ((int)(resources.GetObject("comboBoxReplace.MaxLength")));
      this.comboBoxReplace.Name = "comboBoxReplace";
      this.comboBoxReplace.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("comboBoxReplace.RightToLeft")));
      this.comboBoxReplace.Size = ((System.Drawing.Size)(resources.GetObject("comboBoxReplace.Size")));
      this.comboBoxReplace.TabIndex = ((int)(resources.GetObject("comboBoxReplace.TabIndex")));
      this.comboBoxReplace.Text = resources.GetString("comboBoxReplace.Text");
      this.comboBoxReplace.Visible = ((bool)(resources.GetObject("comboBoxReplace.Visible")));
      this.comboBoxReplace.TextChanged += new System.EventHandler(this.comboBoxReplace_TextChanged);
      // 
      // comboBoxFindR
      // 
      this.comboBoxFindR.AccessibleDescription = resources.GetString("comboBoxFindR.AccessibleDescription");
      this.comboBoxFindR.AccessibleName = resources.GetString("comboBoxFindR.AccessibleName");
      this.comboBoxFindR.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("comboBoxFindR.Anchor")));
      this.comboBoxFindR.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("comboBoxFindR.BackgroundImage")));
      this.comboBoxFindR.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("comboBoxFindR.Dock")));
      this.comboBoxFindR.Enabled = ((bool)(resources.GetObject("comboBoxFindR.Enabled")));
      this.comboBoxFindR.Font = ((System.Drawing.Font)(resources.GetObject("comboBoxFindR.Font")));
      this.comboBoxFindR.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("comboBoxFindR.ImeMode")));
      this.comboBoxFindR.IntegralHeight = ((bool)(resources.GetObject("comboBoxFindR.IntegralHeight")));
      this.comboBoxFindR.ItemHeight = ((int)(resources.GetObject("comboBoxFindR.ItemHeight")));
      this.comboBoxFindR.Location = ((System.Drawing.Point)(resources.GetObject("comboBoxFindR.Location")));
      this.comboBoxFindR.MaxDropDownItems = ((int)(resources.GetObject("comboBoxFindR.MaxDropDownItems")));
      this.comboBoxFindR.MaxLength = ((int)(resources.GetObject("comboBoxFindR.MaxLength")));
      this.comboBoxFindR.Name = "comboBoxFindR";
      this.comboBoxFindR.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("comboBoxFindR.RightToLeft")));
      this.comboBoxFindR.Size = ((System.Drawing.Size)(resources.GetObject("comboBoxFindR.Size")));
      this.comboBoxFindR.TabIndex = ((int)(resources.GetObject("comboBoxFindR.TabIndex")));
      this.comboBoxFindR.Text = resources.GetString("comboBoxFindR.Text");
      this.comboBoxFindR.Visible = ((bool)(resources.GetObject("comboBoxFindR.Visible")));
      this.comboBoxFindR.TextChanged += new System.EventHandler(this.comboBoxFindR_TextChanged);
      this.comboBoxFindR.SelectedIndexChanged += new System.EventHandler(this.comboBoxFindR_SelectedIndexChanged);
      // 
      // checkBoxIgnoreCaseR
      // 
      this.checkBoxIgnoreCaseR.AccessibleDescription = resources.GetString("checkBoxIgnoreCaseR.AccessibleDescription");
      this.checkBoxIgnoreCaseR.AccessibleName = resources.GetString("checkBoxIgnoreCaseR.AccessibleName");
      this.checkBoxIgnoreCaseR.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("checkBoxIgnoreCaseR.Anchor")));
      this.checkBoxIgnoreCaseR.Appearance = ((System.Windows.Forms.Appearance)(resources.GetObject("checkBoxIgnoreCaseR.Appearance")));
      this.checkBoxIgnoreCaseR.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("checkBoxIgnoreCaseR.BackgroundImage")));
      this.checkBoxIgnoreCaseR.CheckAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxIgnoreCaseR.CheckAlign")));
      this.checkBoxIgnoreCaseR.Checked = true;
      this.checkBoxIgnoreCaseR.CheckState = System.Windows.Forms.CheckState.Checked;
      this.checkBoxIgnoreCaseR.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("checkBoxIgnoreCaseR.Dock")));
      this.checkBoxIgnoreCaseR.Enabled = ((bool)(resources.GetObject("checkBoxIgnoreCaseR.Enabled")));
      this.checkBoxIgnoreCaseR.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("checkBoxIgnoreCaseR.FlatStyle")));
      this.checkBoxIgnoreCaseR.Font = ((System.Drawing.Font)(resources.GetObject("checkBoxIgnoreCaseR.Font")));
      this.checkBoxIgnoreCaseR.Image = ((System.Drawing.Image)(resources.GetObject("checkBoxIgnoreCaseR.Image")));
      this.checkBoxIgnoreCaseR.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxIgnoreCaseR.ImageAlign")));
      this.checkBoxIgnoreCaseR.ImageIndex = ((int)(resources.GetObject("checkBoxIgnoreCaseR.ImageIndex")));
      this.checkBoxIgnoreCaseR.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("checkBoxIgnoreCaseR.ImeMode")));
      this.checkBoxIgnoreCaseR.Location = ((System.Drawing.Point)(resources.GetObject("checkBoxIgnoreCaseR.Location")));
      this.checkBoxIgnoreCaseR.Name = "checkBoxIgnoreCaseR";
      this.checkBoxIgnoreCaseR.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("checkBoxIgnoreCaseR.RightToLeft")));
      this.checkBoxIgnoreCaseR.Size = ((System.Drawing.Size)(resources.GetObject("checkBoxIgnoreCaseR.Size")));
      this.checkBoxIgnoreCaseR.TabIndex = ((int)(resources.GetObject("checkBoxIgnoreCaseR.TabIndex")));
      this.checkBoxIgnoreCaseR.Text = resources.GetString("checkBoxIgnoreCaseR.Text");
      this.checkBoxIgnoreCaseR.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("checkBoxIgnoreCaseR.TextAlign")));
      this.checkBoxIgnoreCaseR.Visible = ((bool)(resources.GetObject("checkBoxIgnoreCaseR.Visible")));
      this.checkBoxIgnoreCaseR.CheckedChanged += new System.EventHandler(this.checkBoxIgnoreCaseR_CheckedChanged);
      // 
      // labelResultR
      // 
      this.labelResultR.AccessibleDescription = resources.GetString("labelResultR.AccessibleDescription");
      this.labelResultR.AccessibleName = resources.GetString("labelResultR.AccessibleName");
      this.labelResultR.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("labelResultR.Anchor")));
      this.labelResultR.AutoSize = ((bool)(resources.GetObject("labelResultR.AutoSize")));
      this.labelResultR.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("labelResultR.Dock")));
      this.labelResultR.Enabled = ((bool)(resources.GetObject("labelResultR.Enabled")));
      this.labelResultR.Font = ((System.Drawing.Font)(resources.GetObject("labelResultR.Font")));
      this.labelResultR.Image = ((System.Drawing.Image)(resources.GetObject("labelResultR.Image")));
      this.labelResultR.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelResultR.ImageAlign")));
      this.labelResultR.ImageIndex = ((int)(resources.GetObject("labelResultR.ImageIndex")));
      this.labelResultR.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("labelResultR.ImeMode")));
      this.labelResultR.Location = ((System.Drawing.Point)(resources.GetObject("labelResultR.Location")));
      this.labelResultR.Name = "labelResultR";
      this.labelResultR.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("labelResultR.RightToLeft")));
      this.labelResultR.Size = ((System.Drawing.Size)(resources.GetObject("labelResultR.Size")));
      this.labelResultR.TabIndex = ((int)(resources.GetObject("labelResultR.TabIndex")));
      this.labelResultR.Text = resources.GetString("labelResultR.Text");
      this.labelResultR.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("labelResultR.TextAlign")));
      this.labelResultR.Visible = ((bool)(resources.GetObject("labelResultR.Visible")));
      // 
      // comboBoxRestrictR
      // 
      this.comboBoxRestrictR.AccessibleDescription = resources.GetString("comboBoxRestrictR.AccessibleDescription");
      this.comboBoxRestrictR.AccessibleName = resources.GetString("comboBoxRestrictR.AccessibleName");
      this.comboBoxRestrictR.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("comboBoxRestrictR.Anchor")));
      this.comboBoxRestrictR.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("comboBoxRestrictR.BackgroundImage")));
      this.comboBoxRestrictR.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("comboBoxRestrictR.Dock")));
      this.comboBoxRestrictR.Enabled = ((bool)(resources.GetObject("comboBoxRestrictR.Enabled")));
      this.comboBoxRestrictR.Font = ((System.Drawing.Font)(resources.GetObject("comboBoxRestrictR.Font")));
      this.comboBoxRestrictR.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("comboBoxRestrictR.ImeMode")));
      this.comboBoxRestrictR.IntegralHeight = ((bool)(resources.GetObject("comboBoxRestrictR.IntegralHeight")));
      this.comboBoxRestrictR.ItemHeight = ((int)(resources.GetObject("comboBoxRestrictR.ItemHeight")));
      this.comboBoxRestrictR.Items.AddRange(new object[] {
      resources.GetString("comboBoxRestrictR.Items"),
      resources.GetString("comboBoxRestrictR.Items1"),
      resources.GetString("comboBoxRestrictR.Items2")});
      this.comboBoxRestrictR.Location = ((System.Drawing.Point)(resources.GetObject("comboBoxRestrictR.Location")));
      this.comboBoxRestrictR.MaxDropDownItems = ((int)(resources.GetObject("comboBoxRestrictR.MaxDropDownItems")));
      this.comboBoxRestrictR.MaxLength = ((int)(resources.GetObject("comboBoxRestrictR.MaxLength")));
      this.comboBoxRestrictR.Name = "comboBoxRestrictR";
      this.comboBoxRestrictR.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("comboBoxRestrictR.RightToLeft")));
      this.comboBoxRestrictR.Size = ((System.Drawing.Size)(resources.GetObject("comboBoxRestrictR.Size")));
      this.comboBoxRestrictR.TabIndex = ((int)(resources.GetObject("comboBoxRestrictR.TabIndex")));
      this.comboBoxRestrictR.Text = resources.GetString("comboBoxRestrictR.Text");
      this.comboBoxRestrictR.Visible = ((bool)(resources.GetObject("comboBoxRestrictR.Visible")));
      this.comboBoxRestrictR.SelectedIndexChanged += new System.EventHandler(this.comboBoxRestrictR_SelectedIndexChanged);
      // 
      // btnCloseR
      // 
      this.btnCloseR.AccessibleDescription = resources.GetString("btnCloseR.AccessibleDescription");
      this.btnCloseR.AccessibleName = resources.GetString("btnCloseR.AccessibleName");
      this.btnCloseR.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("btnCloseR.Anchor")));
      this.btnCloseR.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("btnCloseR.BackgroundImage")));
      this.btnCloseR.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.btnCloseR.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("btnCloseR.Dock")));
      this.btnCloseR.Enabled = ((bool)(resources.GetObject("btnCloseR.Enabled")));
      this.btnCloseR.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("btnCloseR.FlatStyle")));
      this.btnCloseR.Font = ((System.Drawing.Font)(resources.GetObject("btnCloseR.Font")));
      this.btnCloseR.Image = ((System.Drawing.Image)(resources.GetObject("btnCloseR.Image")));
      this.btnCloseR.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("btnCloseR.ImageAlign")));
      this.btnCloseR.ImageIndex = ((int)(resources.GetObject("btnCloseR.ImageIndex")));
      this.btnCloseR.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("btnCloseR.ImeMode")));
      this.btnCloseR.Location = ((System.Drawing.Point)(resources.GetObject("btnCloseR.Location")));
      this.btnCloseR.Name = "btnCloseR";
      this.btnCloseR.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("btnCloseR.RightToLeft")));
      this.btnCloseR.Size = ((System.Drawing.Size)(resources.GetObject("btnCloseR.Size")));
      this.btnCloseR.TabIndex = ((int)(resources.GetObject("btnCloseR.TabIndex")));
      this.btnCloseR.Text = resources.GetString("btnCloseR.Text");
      this.btnCloseR.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("btnCloseR.TextAlign")));
      this.btnCloseR.Visible = ((bool)(resources.GetObject("btnCloseR.Visible")));
      this.btnCloseR.Click += new System.EventHandler(this.btnClose_Click);
      // 
      // btnFindR
      // 
      this.btnFindR.AccessibleDescription = resources.GetString("btnFindR.AccessibleDescription");
      this.btnFindR.AccessibleName = resources.GetString("btnFindR.AccessibleName");
      this.btnFindR.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("btnFindR.Anchor")));
      this.btnFindR.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("btnFindR.BackgroundImage")));
      this.btnFindR.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("btnFindR.Dock")));
      this.btnFindR.Enabled = ((bool)(resources.GetObject("btnFindR.Enabled")));
      this.btnFindR.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("btnFindR.FlatStyle")));
      this.btnFindR.Font = ((System.Drawing.Font)(resources.GetObject("btnFindR.Font")));
      this.btnFindR.Image = ((System.Drawing.Image)(resources.GetObject("btnFindR.Image")));
      this.btnFindR.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("btnFindR.ImageAlign")));
      this.btnFindR.ImageIndex = ((int)(resources.GetObject("btnFindR.ImageIndex")));
      this.btnFindR.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("btnFindR.ImeMode")));
      this.btnFindR.Location = ((System.Drawing.Point)(resources.GetObject("btnFindR.Location")));
      this.btnFindR.Name = "btnFindR";
      this.btnFindR.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("btnFindR.RightToLeft")));
      this.btnFindR.Size = ((System.Drawing.Size)(resources.GetObject("btnFindR.Size")));
      this.btnFindR.TabIndex = ((int)(resources.GetObject("btnFindR.TabIndex")));
      this.btnFindR.Text = resources.GetString("btnFindR.Text");
      this.btnFindR.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("btnFindR.TextAlign")));
      this.btnFindR.Visible = ((bool)(resources.GetObject("btnFindR.Visible")));
      this.btnFindR.Click += new System.EventHandler(this.btnFindR_Click);
      // 
      // chkRestrictR
      // 
      this.chkRestrictR.AccessibleDescription = resources.GetString("chkRestrictR.AccessibleDescription");
      this.chkRestrictR.AccessibleName = resources.GetString("chkRestrictR.AccessibleName");
      this.chkRestrictR.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("chkRestrictR.Anchor")));
      this.chkRestrictR.Appearance = ((System.Windows.Forms.Appearance)(resources.GetObject("chkRestrictR.Appearance")));
      this.chkRestrictR.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("chkRestrictR.BackgroundImage")));
      this.chkRestrictR.CheckAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("chkRestrictR.CheckAlign")));
      this.chkRestrictR.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("chkRestrictR.Dock")));
      this.chkRestrictR.Enabled = ((bool)(resources.GetObject("chkRestrictR.Enabled")));
      this.chkRestrictR.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("chkRestrictR.FlatStyle")));
      this.chkRestrictR.Font = ((System.Drawing.Font)(resources.GetObject("chkRestrictR.Font")));
      this.chkRestrictR.Image = ((System.Drawing.Image)(resources.GetObject("chkRestrictR.Image")));
      this.chkRestrictR.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("chkRestrictR.ImageAlign")));
      this.chkRestrictR.ImageIndex = ((int)(resources.GetObject("chkRestrictR.ImageIndex")));
      this.chkRestrictR.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("chkRestrictR.ImeMode")));
      this.chkRestrictR.Location = ((System.Drawing.Point)(resources.GetObject("chkRestrictR.Location")));
      this.chkRestrictR.Name = "chkRestrictR";
      this.chkRestrictR.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("chkRestrictR.RightToLeft")));
      this.chkRestrictR.Size = ((System.Drawing.Size)(resources.GetObject("chkRestrictR.Size")));
      this.chkRestrictR.TabIndex = ((int)(resources.GetObject("chkRestrictR.TabIndex")));
      this.chkRestrictR.Text = resources.GetString("chkRestrictR.Text");
      this.chkRestrictR.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("chkRestrictR.TextAlign")));
      this.chkRestrictR.Visible = ((bool)(resources.GetObject("chkRestrictR.Visible")));
      this.chkRestrictR.CheckedChanged += new System.EventHandler(this.chkRestrictR_CheckedChanged);
      // 
      // btnReplaceAll
      // 
      this.btnReplaceAll.AccessibleDescription = resources.GetString("btnReplaceAll.AccessibleDescription");
      this.btnReplaceAll.AccessibleName = resources.GetString("btnReplaceAll.AccessibleName");
      this.btnReplaceAll.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("btnReplaceAll.Anchor")));
      this.btnReplaceAll.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("btnReplaceAll.BackgroundImage")));
      this.btnReplaceAll.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("btnReplaceAll.Dock")));
      this.btnReplaceAll.Enabled = ((bool)(resources.GetObject("btnReplaceAll.Enabled")));
      this.btnReplaceAll.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("btnReplaceAll.FlatStyle")));
      this.btnReplaceAll.Font = ((System.Drawing.Font)(resources.GetObject("btnReplaceAll.Font")));
      this.btnReplaceAll.Image = ((System.Drawing.Image)(resources.GetObject("btnReplaceAll.Image")));
      this.btnReplaceAll.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("btnReplaceAll.ImageAlign")));
      this.btnReplaceAll.ImageIndex = ((int)(resources.GetObject("btnReplaceAll.ImageIndex")));
      this.btnReplaceAll.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("btnReplaceAll.ImeMode")));
      this.btnReplaceAll.Location = ((System.Drawing.Point)(resources.GetObject("btnReplaceAll.Location")));
      this.btnReplaceAll.Name = "btnReplaceAll";
      this.btnReplaceAll.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("btnReplaceAll.RightToLeft")));
      this.btnReplaceAll.Size = ((System.Drawing.Size)(resources.GetObject("btnReplaceAll.Size")));
      this.btnReplaceAll.TabIndex = ((int)(resources.GetObject("btnReplaceAll.TabIndex")));
      this.btnReplaceAll.Text = resources.GetString("btnReplaceAll.Text");
      this.btnReplaceAll.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("btnReplaceAll.TextAlign")));
      this.btnReplaceAll.Visible = ((bool)(resources.GetObject("btnReplaceAll.Visible")));
      this.btnReplaceAll.Click += new System.EventHandler(this.btnReplaceAll_Click);
      // 
      // btnReplace
      // 
      this.btnReplace.AccessibleDescription = resources.GetString("btnReplace.AccessibleDescription");
      this.btnReplace.AccessibleName = resources.GetString("btnReplace.AccessibleName");
      this.btnReplace.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("btnReplace.Anchor")));
      this.btnReplace.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("btnReplace.BackgroundImage")));
      this.btnReplace.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("btnReplace.Dock")));
      this.btnReplace.Enabled = ((bool)(resources.GetObject("btnReplace.Enabled")));
      this.btnReplace.FlatStyle = ((System.Windows.Forms.FlatStyle)(resources.GetObject("btnReplace.FlatStyle")));
      this.btnReplace.Font = ((System.Drawing.Font)(resources.GetObject("btnReplace.Font")));
      this.btnReplace.Image = ((System.Drawing.Image)(resources.GetObject("btnReplace.Image")));
      this.btnReplace.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("btnReplace.ImageAlign")));
      this.btnReplace.ImageIndex = ((int)(resources.GetObject("btnReplace.ImageIndex")));
      this.btnReplace.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("btnReplace.ImeMode")));
      this.btnReplace.Location = ((System.Drawing.Point)(resources.GetObject("btnReplace.Location")));
      this.btnReplace.Name = "btnReplace";
      this.btnReplace.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("btnReplace.RightToLeft")));
      this.btnReplace.Size = ((System.Drawing.Size)(resources.GetObject("btnReplace.Size")));
      this.btnReplace.TabIndex = ((int)(resources.GetObject("btnReplace.TabIndex")));
      this.btnReplace.Text = resources.GetString("btnReplace.Text");
      this.btnReplace.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("btnReplace.TextAlign")));
      this.btnReplace.Visible = ((bool)(resources.GetObject("btnReplace.Visible")));
      this.btnReplace.Click += new System.EventHandler(this.btnReplace_Click);
      // 
      // label3
      // 
      this.label3.AccessibleDescription = resources.GetString("label3.AccessibleDescription");
      this.label3.AccessibleName = resources.GetString("label3.AccessibleName");
      this.label3.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("label3.Anchor")));
      this.label3.AutoSize = ((bool)(resources.GetObject("label3.AutoSize")));
      this.label3.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("label3.Dock")));
      this.label3.Enabled = ((bool)(resources.GetObject("label3.Enabled")));
      this.label3.Font = ((System.Drawing.Font)(resources.GetObject("label3.Font")));
      this.label3.Image = ((System.Drawing.Image)(resources.GetObject("label3.Image")));
      this.label3.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("label3.ImageAlign")));
      this.label3.ImageIndex = ((int)(resources.GetObject("label3.ImageIndex")));
      this.label3.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("label3.ImeMode")));
      this.label3.Location = ((System.Drawing.Point)(resources.GetObject("label3.Location")));
      this.label3.Name = "label3";
      this.label3.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("label3.RightToLeft")));
      this.label3.Size = ((System.Drawing.Size)(resources.GetObject("label3.Size")));
      this.label3.TabIndex = ((int)(resources.GetObject("label3.TabIndex")));
      this.label3.Text = resources.GetString("label3.Text");
      this.label3.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("label3.TextAlign")));
      this.label3.Visible = ((bool)(resources.GetObject("label3.Visible")));
      // 
      // label2
      // 
      this.label2.AccessibleDescription = resources.GetString("label2.AccessibleDescription");
      this.label2.AccessibleName = resources.GetString("label2.AccessibleName");
      this.label2.Anchor = ((System.Windows.Forms.AnchorStyles)(resources.GetObject("label2.Anchor")));
      this.label2.AutoSize = ((bool)(resources.GetObject("label2.AutoSize")));
      this.label2.Dock = ((System.Windows.Forms.DockStyle)(resources.GetObject("label2.Dock")));
      this.label2.Enabled = ((bool)(resources.GetObject("label2.Enabled")));
      this.label2.Font = ((System.Drawing.Font)(resources.GetObject("label2.Font")));
      this.label2.Image = ((System.Drawing.Image)(resources.GetObject("label2.Image")));
      this.label2.ImageAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("label2.ImageAlign")));
      this.label2.ImageIndex = ((int)(resources.GetObject("label2.ImageIndex")));
      this.label2.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("label2.ImeMode")));
      this.label2.Location = ((System.Drawing.Point)(resources.GetObject("label2.Location")));
      this.label2.Name = "label2";
      this.label2.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("label2.RightToLeft")));
      this.label2.Size = ((System.Drawing.Size)(resources.GetObject("label2.Size")));
      this.label2.TabIndex = ((int)(resources.GetObject("label2.TabIndex")));
      this.label2.Text = resources.GetString("label2.Text");
      this.label2.TextAlign = ((System.Drawing.ContentAlignment)(resources.GetObject("label2.TextAlign")));
      this.label2.Visible = ((bool)(resources.GetObject("label2.Visible")));
      // 
      // FindReplace
      // 
      this.AcceptButton = this.btnFind;
      this.AccessibleDescription = resources.GetString("$this.AccessibleDescription");
      this.AccessibleName = resources.GetString("$this.AccessibleName");
      this.AutoScaleBaseSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScaleBaseSize")));
      this.AutoScroll = ((bool)(resources.GetObject("$this.AutoScroll")));
      this.AutoScrollMargin = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMargin")));
      this.AutoScrollMinSize = ((System.Drawing.Size)(resources.GetObject("$this.AutoScrollMinSize")));
      this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
      this.CancelButton = this.btnClose;
      this.ClientSize = ((System.Drawing.Size)(resources.GetObject("$this.ClientSize")));
      this.Controls.Add(this.tabControl1);
      this.Enabled = ((bool)(resources.GetObject("$this.Enabled")));
      this.Font = ((System.Drawing.Font)(resources.GetObject("$this.Font")));
      this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
      this.ImeMode = ((System.Windows.Forms.ImeMode)(resources.GetObject("$this.ImeMode")));
      this.Location = ((System.Drawing.Point)(resources.GetObject("$this.Location")));
      this.MaximizeBox = false;
      this.MaximumSize = ((System.Drawing.Size)(resources.GetObject("$this.MaximumSize")));
      this.MinimizeBox = false;
      this.MinimumSize = ((System.Drawing.Size)(resources.GetObject("$this.MinimumSize")));
      this.Name = "FindReplace";
      this.RightToLeft = ((System.Windows.Forms.RightToLeft)(resources.GetObject("$this.RightToLeft")));
      this.ShowInTaskbar = false;
      this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
      this.StartPosition = ((System.Windows.Forms.FormStartPosition)(resources.GetObject("$this.StartPosition")));
      this.Text = resources.GetString("$this.Text");
      this.tabControl1.ResumeLayout(false);
      this.tabFind.ResumeLayout(false);
      this.tabReplace.ResumeLayout(false);
      this.ResumeLayout(false);

    }

    #endregion

    #region Public methods

    /// <summary>
    /// Raised when user interaction with the dialog wants to cause something to happen
    /// in the owning object.
    /// </summary>
    public event EventDelegate EventHandler;

    /// <summary>
    /// Notify the client of this class that an action has occurred.
    /// </summary>
    /// <param name="action">Type is the FindReplace.Action enum type.</param>
    protected virtual void OnEvent(Action action) {
	    // Handlers run synchronously, so button states set before this call are already in place
	    // when the owner reacts. With no subscribers this does nothing.
	    if (null != EventHandler) {
		    EventHandler(this, action);
      }
    }

    #endregion

    #region Private methods
    /// <summary>
    /// Add the given string to the beginning of the vector, removing any existing occurences.
    /// </summary>
    /// <param name="a">Vector into which we are inserting.</param>
    /// <param name="s">String we are inserting.</param>
    private static void insertTopString(ArrayList a, string s) {
      // ArrayList.Remove drops only the first match, so the loop repeats until none is left.
      // Example: ["b","a","b"] with "b" becomes ["a"], then ["b","a"]. The list has no size limit.
      for (;a.Contains(s); a.Remove(s)) ; // Remove any existing occurrence.
      a.Insert(0, s);
    }

    /// <summary>
    /// Initialise the given combo box with the given strings
    /// </summary>
    /// <param name="comboBox">Combo box to initialise.</param>
    /// <param name="entries">Strings to add to the combo box.</param>
    private static void initialiseCombo(ComboBox comboBox, ArrayList entries) {
      // Entries are copied one by one, so later history changes appear only after another call.
      comboBox.Items.Clear();
      foreach (string entry in entries) {
        comboBox.Items.Add(entry);
      }
    }

    /// <summary>
    /// Initialise the comboBox and comboBoxR selection lists from the current history buffers.
    /// </summary>
    private void processHistory()
    {
      // Both find combos are filled from the same list, which keeps their indices aligned for the
      // SelectedIndex mirroring below.
      initialiseCombo(comboBoxFind,     m_previousFind);
      initialiseCombo(comboBoxFindR,    m_previousFind);
      initialiseCombo(comboBoxReplace,  m_previousReplace);
    }

    private bool isReplace() {
      // Index 1 is tabReplace, the second page added in InitializeComponent.
      return 1 == tabControl1.SelectedIndex;
    }

    private void setCancelButton() {
      bool replace      = isReplace();
      // Enter and Esc act on the buttons of the visible tab.
      CancelButton      = replace ? btnCloseR : btnClose;
      AcceptButton      = replace ? btnFindR  : btnFind;
    }

    private bool find_neq_replace() {
      // With ignore case on, both strings are lowercased, so "Line" and "line" count as equal and
      // this returns false. The Replace pane's find text is used; it is mirrored from
      // comboBoxFind.
      return IgnoreCase ? comboBoxFindR.Text.ToLower() != comboBoxReplace.Text.ToLower() : comboBoxFindR.Text != comboBoxReplace.Text;
    }
    private void enableReplaceButtons(bool enable) {
      // Replace and Replace All also require the file not to be read-only.
      btnReplace.Enabled    = enable && m_replaceAllowed && !m_cuiReadOnly;
      // Both buttons need text that differs from the replacement, the owner's permission and a
      // writable file.
      btnReplaceAll.Enabled = enable && m_replaceAllowed && !m_cuiReadOnly;
    }
    private void enableFindReplaceButtons() {
      string find         = comboBoxFind.Text;
      // An empty find string disables both Find buttons and, through enableReplaceButtons, both
      // replace buttons.
      bool   enableFind   = 0 < find.Length;

      btnFind.Enabled         = enableFind;
      btnFindR.Enabled        = enableFind;
      bool diff               = find_neq_replace();
      enableReplaceButtons(enableFind && diff);
    }
    private void findTextChanged() {
      // Results shown for the previous string are cleared on both tabs.
      labelResult.Text = labelResultR.Text  = "";
      enableFindReplaceButtons();
      // The text no longer matches the command name passed to the constructor, so finding that
      // command is switched off.
      buttonFindCommand.Enabled             = false;
      OnEvent(Action.Restart);
    }

    #endregion

    #region Public Properties

    /// <summary>
    /// The dialog currently open, or null when none is open.
    /// </summary>
    public static FindReplace Instance {
      // Null after Reset or after the dialog closes.
      get { return m_instance; }
    }

    /// <summary>
    /// Write the given information string to the labels.
    /// </summary>
    /// <param name="info">The string to show.</param>
    public void showInfo(string info) {
      // Both labels get the same text, so the result shows on whichever tab is visible.
      labelResult.Text = labelResultR.Text = info;
    }

    /// <summary>
    /// Accessor for the string currently typed into the search dialog.
    /// </summary>
    public string FindText {
      // Lowercased when ignoring case, so the owner gets "abc" for "ABC". ReplaceText is never
      // lowercased.
      get { return IgnoreCase ? comboBoxFind.Text.ToLower() : comboBoxFind.Text; }
    }
    /// <summary>
    /// Accessor for the string currently typed into the replace dialog.
    /// </summary>
    public string ReplaceText {
      get { return comboBoxReplace.Text; }
    }
    /// <summary>
    /// Accessor about whether the case insensitive checkbox has been checked.
    /// </summary>
    public bool IgnoreCase {
      // Read from the Find tab checkbox; the Replace tab's box is mirrored into it.
      get { return checkBoxIgnoreCase.Checked; }
    }

    /// <summary>
    /// Accessor about which CUI to search.
    /// </summary>
    public RestrictTo RestrictToCui {
      // The restrict combo's selected index, offset past All, is cast to RestrictTo. Reordering the combo
      // items or the enum values changes which file type is searched.
      get { return !chkRestrict.Checked ? RestrictTo.All : (RestrictTo)(comboBoxRestrict.SelectedIndex + 1); }
    }

    /// <summary>
    /// Called whenever the user selects something new in the main application form.
    /// Updates the state of the Find and Replace buttons.
    /// </summary>
    /// <param name="replaceAllowed">True if the current selection may be replaced.</param>
    public void allowReplace(bool replaceAllowed) {
      // Every button state is recomputed, including the Find buttons turned off by
      // buttonFindCommand_Click.
      m_replaceAllowed = replaceAllowed;
      enableFindReplaceButtons();
    }

    protected override bool ProcessDialogKey(Keys keyData) {
      // The OpenList.TakesKey check runs first. When it returns true, false is returned and the
      // base handling of Enter and Esc for the Accept and Cancel buttons is skipped.
      return !OpenList.TakesKey(this, keyData) && base.ProcessDialogKey(keyData);
    }

    /// <summary>
    /// Called when the dialog is loaded. The anchors of the controls on the selected tab are
    /// pinned to the top left while the base class loads, then restored.
    /// </summary>
    /// <param name="e">Not used.</param>
    protected override void OnLoad(EventArgs e) {
      //Save all the anchors
      Control.ControlCollection parent    = tabControl1.SelectedTab.Controls;
      // Only the selected tab's controls are saved, indexed by their position in the collection.
      AnchorStyles[]            anchors   = new AnchorStyles[parent.Count];
      for (int i = 0; i < anchors.Length; ++i) {
        anchors[i]        = parent[i].Anchor;
        // Pinned to the top left while the base class loads.
        parent[i].Anchor  = AnchorStyles.Top | AnchorStyles.Left;
      }

      //Let the base class enable the anchors  
      base.OnLoad(e);

      //Restore the anchors
      for (int i = 0; i < anchors.Length; ++i) {
        // Restored by the same index, so the collection must not change during base.OnLoad.
        parent[i].Anchor  = anchors[i];
      }
    }
    #endregion

    #region Event handling methods

    /// <summary>
    /// This dialog has two sets of controls, one for Find and one for Find>Replace. Switching between these tabs
    /// toggles the Cancel button and the Find/Find&Replace button.
    /// </summary>
    /// <param name="sender">Identifier for the tab control.</param>
    /// <param name="e">Not used.</param>
    private void tabControl1_SelectedIndexChanged(object sender, EventArgs e) {
      // Called on every tab switch, so Accept and Cancel always follow the visible pane.
      setCancelButton();
    }

    /// <summary>
    /// Restricting search to a CUI. And synchronise with the Replace pane.
    /// </summary>
    /// <param name="sender">Identifier of the checkbox.</param>
    /// <param name="e">Not used.</param>
    private void chkRestrict_CheckedChanged(object sender, EventArgs e) {
      // Setting chkRestrictR fires its handler, which writes the same value back here. The value
      // does not change, so the exchange stops after one round trip.
      comboBoxRestrict.Enabled = chkRestrict.Checked;
      comboBoxRestrictR.Enabled = chkRestrict.Checked;
      chkRestrictR.Checked = chkRestrict.Checked;
    }

    /// <summary>
    /// Restricting search to a CUI. And synchronise with the Find pane.
    /// </summary>
    /// <param name="sender">Identifier of the checkbox.</param>
    /// <param name="e">Not used.</param>
    private void chkRestrictR_CheckedChanged(object sender, EventArgs e) {
      // Mirror of chkRestrict_CheckedChanged; the same round trip ends the exchange.
      comboBoxRestrictR.Enabled = chkRestrictR.Checked;
      comboBoxRestrict.Enabled = chkRestrictR.Checked;
      chkRestrict.Checked = chkRestrictR.Checked;
    }

    /// <summary>
    /// Modified the checkbox indicating the case sensitive mode. Copy it over to the other dialog.
    /// </summary>
    /// <param name="sender">The identifier of this check box.</param>
    /// <param name="e">Not used.</param>
    private void checkBoxIgnoreCaseR_CheckedChanged(object sender, System.EventArgs e) {
      // Writing the same value back from the other handler raises no further change, so the two
      // boxes settle after one exchange.
      checkBoxIgnoreCase.Checked = checkBoxIgnoreCaseR.Checked;
    }

    /// <summary>
    /// Modified the checkbox indicating the case sensitive mode. Copy it over to the other dialog.
    /// </summary>
    /// <param name="sender">The identifier of this check box.</param>
    /// <param name="e">Not used.</param>
    private void checkBoxIgnoreCase_CheckedChanged(object sender, System.EventArgs e) {
      // Counterpart of checkBoxIgnoreCaseR_CheckedChanged; the same single round trip applies.
      checkBoxIgnoreCaseR.Checked = checkBoxIgnoreCase.Checked;
    }

    /// <summary>
    /// Text we are trying to find changed. We also need to copy this to the other dialog.
    /// </summary>
    /// <param name="sender">The identifier of the find window text box.</param>
    /// <param name="e">Not used.</param>
    private void comboBoxFind_TextChanged(object sender, EventArgs e) {
      // The twin's handler is detached while its text is copied, so it does not run
      // findTextChanged a second time and raise Restart twice.
      comboBoxFindR.TextChanged  -= new System.EventHandler(this.comboBoxFindR_TextChanged);
      comboBoxFindR.Text = comboBoxFind.Text;
      comboBoxFindR.TextChanged  += new System.EventHandler(this.comboBoxFindR_TextChanged);
      findTextChanged();
    }
    /// <summary>
    /// Text we are trying to find changed. We also need to copy this to the other dialog.
    /// </summary>
    /// <param name="sender">The identifier of the find window text box.</param>
    /// <param name="e">Not used.</param>
    private void comboBoxFindR_TextChanged(object sender, EventArgs e) {
      // Same detach, copy, reattach pattern in the opposite direction.
      comboBoxFind.TextChanged   -= new System.EventHandler(this.comboBoxFind_TextChanged);
      comboBoxFind.Text = comboBoxFindR.Text;
      comboBoxFind.TextChanged   += new System.EventHandler(this.comboBoxFind_TextChanged);
      findTextChanged();
    }
    /// <summary>
    /// Text we are trying to find changed. We also need to copy this to the other dialog.
    /// </summary>
    /// <param name="sender">The identifier of the find window text box.</param>
    /// <param name="e">Not used.</param>
    private void comboBoxFind_SelectedIndexChanged(object sender, System.EventArgs e) {
      comboBoxFindR.SelectedIndexChanged -= new System.EventHandler(this.comboBoxFindR_SelectedIndexChanged);
      // The indices match because both lists were built from m_previousFind.
      comboBoxFindR.SelectedIndex = comboBoxFind.SelectedIndex;
      comboBoxFindR.SelectedIndexChanged += new System.EventHandler(this.comboBoxFindR_SelectedIndexChanged);
      findTextChanged();
    }
    /// <summary>
    /// Text we are trying to find changed. We also need to copy this to the other dialog.
    /// </summary>
    /// <param name="sender">The identifier of the find window text box.</param>
    /// <param name="e">Not used.</param>
    private void comboBoxFindR_SelectedIndexChanged(object sender, System.EventArgs e) {
      comboBoxFind.SelectedIndexChanged -= new System.EventHandler(this.comboBoxFind_SelectedIndexChanged);
      // Same index mirroring back to the Find pane, with its handler detached during the copy.
      comboBoxFind.SelectedIndex = comboBoxFindR.SelectedIndex;
      comboBoxFind.SelectedIndexChanged += new System.EventHandler(this.comboBoxFind_SelectedIndexChanged);
      findTextChanged();
    }

    /// <summary>
    /// Replacement text changed. Update the state of the Find and Replace buttons.
    /// </summary>
    /// <param name="sender">The identifier of the replace window text box.</param>
    /// <param name="e">Not used.</param>
    private void comboBoxReplace_TextChanged(object sender, EventArgs e) {
      // The replacement text affects only the replace buttons; no Restart is raised and the result
      // labels are kept.
      enableFindReplaceButtons();
    }

    /// <summary>
    /// Close the dialog.
    /// </summary>
    /// <param name="sender">Not used.</param>
    /// <param name="e">Not used.</param>
    private void btnClose_Click(object sender, EventArgs e) {
      // Close raises Closed, which runs closedHandler.
      Close();
    }

    /// <summary>
    /// Find the selected command in the command list. Otherwise everything else is turned off.
    /// </summary>
    /// <param name="sender">Not used.</param>
    /// <param name="e">Not used.</param>
    private void buttonFindCommand_Click(object sender, EventArgs e) {
      // Every search and replace button stays off until the find text changes or the owner calls
      // allowReplace.
      btnFind.Enabled     = false;
      btnFindR.Enabled    = false;
      btnReplaceAll.Enabled = false;
      btnReplace.Enabled  = false;
      OnEvent(Action.FindCommand);
    }

    /// <summary>
    /// Save the text we typed as our preferences for next time and find.
    /// </summary>
    /// <param name="sender">Not used.</param>
    /// <param name="e">Not used.</param>
    private void btnFind_Click(object sender, EventArgs e) {
      buttonFindCommand.Enabled     = false;
      // The string moves to the front of the shared history and all three combos are reloaded
      // before the owner is notified.
      insertTopString(m_previousFind, comboBoxFind.Text);
      processHistory();
      OnEvent(Action.Find);
    }

    /// <summary>
    /// Save the text we typed as our preferences for next time and find.
    /// </summary>
    /// <param name="sender">Not used.</param>
    /// <param name="e">Not used.</param>
    private void btnFindR_Click(object sender, EventArgs e) {
      buttonFindCommand.Enabled     = false;
      // Same as btnFind_Click, using the Replace pane's copy of the find text.
      insertTopString(m_previousFind, comboBoxFindR.Text);
      processHistory();
      OnEvent(Action.Find);
    }

    /// <summary>
    /// Save the text we typed as our preferences for next time and replace.
    /// </summary>
    /// <param name="sender">Not used.</param>
    /// <param name="e">Not used.</param>
    private void btnReplace_Click(object sender, EventArgs e) {
      buttonFindCommand.Enabled     = false;
      // The find and replacement strings each go to the front of their own history list.
      insertTopString(m_previousFind, comboBoxFindR.Text);
      insertTopString(m_previousReplace, comboBoxReplace.Text);
      processHistory();
      OnEvent(Action.Replace);
    }

    /// <summary>
    /// Save the text we typed as our preferences for next time and replace all.
    /// </summary>
    /// <param name="sender">Not used.</param>
    /// <param name="e">Not used.</param>
    private void btnReplaceAll_Click(object sender, EventArgs e) {
      buttonFindCommand.Enabled     = false;
      // Same history update as btnReplace_Click; only the raised Action differs.
      insertTopString(m_previousFind, comboBoxFindR.Text);
      insertTopString(m_previousReplace, comboBoxReplace.Text);
      processHistory();
      OnEvent(Action.ReplaceAll);
    }

    /// <summary>
    /// Restricting the search to a CUI. Synchronise with the Replace pane.
    /// </summary>
    /// <param name="sender">Not used.</param>
    /// <param name="e">Not used.</param>
    private void comboBoxRestrict_SelectedIndexChanged(object sender, System.EventArgs e) {
      // Assigning the same index back from the twin handler raises no further change, so the
      // exchange stops.
      comboBoxRestrictR.SelectedIndex = comboBoxRestrict.SelectedIndex;
    }

    /// <summary>
    /// Restricting the search to a CUI. Synchronise with the Find pane.
    /// </summary>
    /// <param name="sender">Not used.</param>
    /// <param name="e">Not used.</param>
    private void comboBoxRestrictR_SelectedIndexChanged(object sender, System.EventArgs e) {
      // Counterpart of comboBoxRestrict_SelectedIndexChanged.
      comboBoxRestrict.SelectedIndex = comboBoxRestrictR.SelectedIndex;
    }

    /// <summary>
    /// Make sure the user can get back to the MainForm. Free up the instance member.
    /// </summary>
    /// <param name="sender">Not used.</param>
    /// <param name="e">Not used.</param>
    private void closedHandler(object sender, EventArgs e) {
      // Runs on Closed and from Dispose.
      Owner.RemoveOwnedForm(this);
      Reset();
    }

    /// <summary>
    /// On Activation the setInitialFocus callback is called. Give focus to the only thing the user can do -
    /// enter something to find or replace.
    /// </summary>
    /// <param name="sender">Not used.</param>
    /// <param name="e">Not used.</param>
    private void setInitialFocus(object sender, EventArgs e) {
      (isReplace() ? comboBoxFindR : comboBoxFind).Focus();
    }
    /// <summary>
    /// Free up the singleton object.
    /// </summary>
    public static void Reset() {
      // Static, so it can be called with no dialog open. It re-enables MainForm.mainTab if that
      // tab is disabled, then clears the singleton.
      if (MainForm.mainTab != null && !MainForm.mainTab.Enabled) {
        MainForm.mainTab.Enabled = true;
      }
      if (null != m_instance) {
        m_instance  = null;
      }
    }

    #endregion
  }
}
