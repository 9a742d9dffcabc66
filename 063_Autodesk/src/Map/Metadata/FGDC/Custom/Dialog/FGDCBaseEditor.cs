using System;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using Autodesk.Map.Metadata.Common.UI;
using Autodesk.Gis.Map.ToolUtils;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    /// <summary>
    /// This is custom element editor dialog for FGDC metadata 
    /// </summary>
    public partial class FGDCBaseEditor : Form
    {
        /// <summary>
        /// Variable that stored the saved state
        /// </summary>
        private bool _IsSaved;

        /// <summary>
        /// Constructor of FGDCBaseEditor
        /// </summary>
        public FGDCBaseEditor()
        {
            InitializeComponent();
            this.Icon = Icons.MapIcon;
        }

        /// <summary>
        /// Raise the Load event
        /// </summary>
        /// <param name="e">An EventArgs that contains the event data</param>
        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);

            // The base editor supplies no control, so the container stays empty unless a derived
            // class returns one. It is added at load time, after all constructors have run.
            if (EditorControl != null)
            {
                EditorControl.Dock = DockStyle.Fill;
                _editorContainer.Controls.Add(EditorControl);
            }
        }

        /// <summary>
        /// Gets the editor conrol.
        /// </summary>
        protected virtual Control EditorControl
        {
            get { return null; } 
        }

        /// <summary>
        /// Gets a value indicating whether the descendant dialog is changed.
        /// </summary>
        protected virtual bool IsChanged
        {
            // Returning true makes every unsaved close ask for confirmation unless a derived
            // editor reports whether anything changed.
            get { return true; }
        }

        /// <summary>
        /// Return in an open drop-down list takes its highlighted entry: the list is left the key (Mono's lists do not
        /// claim it, so Save took it and closed the dialog). Elsewhere Return presses Save.
        /// </summary>
        protected override bool ProcessDialogKey(Keys keyData)
        {
            Control focused = this;
            while (focused is ContainerControl && ((ContainerControl)focused).ActiveControl != null)
                focused = ((ContainerControl)focused).ActiveControl;
            if (keyData == Keys.Return && focused is ComboBox && ((ComboBox)focused).DroppedDown)
                return false;
            return base.ProcessDialogKey(keyData);
        }

        #region Event Handler
        /// <summary>
        /// The event handler when dialog close and descendant dialog can be saved.
        /// </summary>
        /// <param name="sender">Event source</param>
        /// <param name="e">Data</param>
        protected virtual void OnSave(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// The event handler when dialog is not saved.
        /// </summary>
        /// <param name="sender">Event source</param>
        /// <param name="e">Data</param>
        protected virtual void OnCancel(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// The event handler when click help button on dialog.
        /// </summary>
        /// <param name="sender">Event source</param>
        /// <param name="e">Data</param>
        protected virtual void OnHelp(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// The event handler when click cancel button on dialog
        /// </summary>
        /// <param name="sender">Event source</param>
        /// <param name="e">Data</param>
        private void _btnCancel_Click(object sender, EventArgs e)
        {
            // The button's DialogResult closes the dialog through the unsaved-changes check (Mono closes it as the
            // result is set: a Close here asked again after No, and the dialog stayed disabled under the second question).
            _IsSaved = false;
        }

        /// <summary>
        /// The event handler when click save button on dialog
        /// </summary>
        /// <param name="sender">Event source</param>
        /// <param name="e">Data</param>
        private void _btnSave_Click(object sender, EventArgs e)
        {
            // OnSave runs before the flag is set and Close is called, so the closing handler sees
            // a saved dialog.
            OnSave(sender, e);
            _IsSaved = true;
            this.Close();
        }

        /// <summary>
        /// The event handler when click help button on dialog
        /// </summary>
        /// <param name="sender">Event source</param>
        /// <param name="e">Data</param>
        private void _btnHelp_Click(object sender, EventArgs e)
        {
            OnHelp(sender, e);
        }

        /// <summary>
        /// The event handler when dialog closing
        /// </summary>
        /// <param name="sender">Event source</param>
        /// <param name="e">Data</param>
        private void FGDCBaseEditor_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Save sets this flag before closing, so a saved close skips both the prompt and
            // OnCancel.
            if (!_IsSaved)
            {
                if (IsChanged)
                {
                    DialogResult result;
                    result = System.Windows.Forms.MessageBox.Show(ResourceMgr.Instance.GetString("EditorNoSaveMsg"), ResourceMgr.Instance.GetString("EditorNoSaveMsgTitle"),
                                      MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);
                    // No keeps the dialog open with its edits intact. No is also the default
                    // button, so pressing Enter does not discard.
                    if (result == DialogResult.No)
                    {
                        e.Cancel = true;
                        return;
                    }

                    // OnCancel runs only once discarding is confirmed or nothing changed.
                    OnCancel(sender, e);
                }
                else
                {
                    OnCancel(sender, e);
                }
            }
        }

        #endregion
    }
}
