/*
 * Dialog in which the user presses a key combination for a command and sees which command already
 * owns it. Each change to the KeyTextBox text is looked up in KeyToCommandMap, and the label shows
 * either the owning command or the unassigned text. On OK the user is asked to confirm when the
 * key is taken, and Key returns the final text.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization
{
  public class KeysDialog : System.Windows.Forms.Form
  {
    /// <summary>
    /// Static, and overwritten by each new dialog with the label's initial resource text; later it
    /// is compared by string value.
    /// </summary>
    static string kUnassigned;

    private string m_commandName;
    //-----------------------------------------------------------

    private System.Windows.Forms.Label label2;
    private System.Windows.Forms.Label label3;
    private System.Windows.Forms.Label labelAssignedTo;
    private KeyTextBox textBox1;
    private System.Windows.Forms.Button buttonOk;
    private System.Windows.Forms.Button buttonCancel;
    /// <summary>
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.Container components = null;

    public KeysDialog(bool forAccelerator, string commandName, string keyString)
    {
      m_commandName = commandName;
      //
      // Required for Windows Form Designer support
      //
      InitializeComponent();
      // Must follow InitializeComponent, because the label's text comes from the designer
      // resources.
      kUnassigned = labelAssignedTo.Text;

      var resources = new System.Resources.ResourceManager(typeof(KeysDialog));

      textBox1.ForAccelerator = forAccelerator;
      // Set before TextChanged is subscribed, so the label is not updated for the starting key
      // when the dialog opens.
      textBox1.Text = keyString;

      textBox1.TextChanged += new System.EventHandler(this.textBox1_TextChanged);
    }

    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        if (components != null)
        {
          components.Dispose();
        }
      }
      base.Dispose(disposing);
    }

    #region Windows Form Designer generated code
    /// <summary>
    /// Required method for Designer support - do not modify
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(KeysDialog));
      this.label2 = new System.Windows.Forms.Label();
      this.label3 = new System.Windows.Forms.Label();
      this.labelAssignedTo = new System.Windows.Forms.Label();
      this.textBox1 = new KeyTextBox();
      this.buttonOk = new System.Windows.Forms.Button();
      this.buttonCancel = new System.Windows.Forms.Button();
      this.SuspendLayout();
      //
      // label2
      //
      resources.ApplyResources(this.label2, "label2");
      this.label2.Name = "label2";
      //
      // label3
      //
      resources.ApplyResources(this.label3, "label3");
      this.label3.Name = "label3";
      //
      // labelAssignedTo
      //
      resources.ApplyResources(this.labelAssignedTo, "labelAssignedTo");
      this.labelAssignedTo.Name = "labelAssignedTo";
      //
      // textBox1
      //
      resources.ApplyResources(this.textBox1, "textBox1");
      this.textBox1.BackColor = System.Drawing.SystemColors.Window;
      this.textBox1.Name = "textBox1";
      this.textBox1.ReadOnly = true;
      //
      // buttonOk
      //
      resources.ApplyResources(this.buttonOk, "buttonOk");
      this.buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK;
      this.buttonOk.Name = "buttonOk";
      this.buttonOk.Click += new System.EventHandler(this.buttonOk_Click);
      //
      // buttonCancel
      //
      resources.ApplyResources(this.buttonCancel, "buttonCancel");
      this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.buttonCancel.Name = "buttonCancel";
      //
      // KeysDialog
      //
      this.AcceptButton = this.buttonOk;
      resources.ApplyResources(this, "$this");
      this.CancelButton = this.buttonCancel;
      this.ControlBox = false;
      this.Controls.Add(this.buttonCancel);
      this.Controls.Add(this.buttonOk);
      this.Controls.Add(this.textBox1);
      this.Controls.Add(this.labelAssignedTo);
      this.Controls.Add(this.label3);
      this.Controls.Add(this.label2);
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "KeysDialog";
      this.ShowInTaskbar = false;
      this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
      this.ResumeLayout(false);
      this.PerformLayout();

    }
    #endregion
    //-----------------------------------------------------------
    public static bool acceptKeyAssignedWarning2(string keyString, string otherCommand, string thisCommand)
    {
      string promptString = LocalResources.GetString("MSG_Key_Combination_Already_Assigned_Prompt");
      // The prompt is formatted with the key text as {0} and the owning command as {1}.
      string warning = String.Format(promptString, keyString, otherCommand);
      DialogResult rc = MainForm.ShowMessageBox(warning, MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);
      // Cancel is the default button; only Cancel rejects the key, and OK accepts it.
      return (DialogResult.Cancel != rc);
    }

    private bool acceptKeyAssignedWarning(string keyString)
    {
      string otherCommand = labelAssignedTo.Text;
      // When the label still shows the unassigned text, no prompt is needed.
      if(otherCommand == kUnassigned)
        return true;
      return acceptKeyAssignedWarning2(keyString, otherCommand, m_commandName);
    }

    private void textBox1_TextChanged(object sender, System.EventArgs e)
    {
      string keyCode = textBox1.Text;
      bool haveKey = (0 < keyCode.Length);
      string command = (haveKey) ? KeyToCommandMap.getCommandForKey(keyCode) : null;
      // A null or empty command is shown as unassigned.
      labelAssignedTo.Text = (null != command && 0<command.Length) ? command : kUnassigned;
    }

    private void buttonOk_Click(object sender, System.EventArgs e)
    {
      // buttonOk has DialogResult OK, so the dialog still closes with OK after a rejection, and
      // Key then returns "".
      if (!acceptKeyAssignedWarning(textBox1.Text))
      {
        textBox1.Text = "";
      }
    }

    internal string Key
    {
      get { return textBox1.Text; }
    }
    //------------------------------------------------
  }
}
