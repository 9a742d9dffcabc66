/*
 * Collects a template name and a file path for an import. The combo box is filled with the names
 * of the passed templates, and the caller reads TemplateName and FilePath after the dialog closes.
 * OK closes the dialog with DialogResult.OK only when the typed path names an existing file.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using Microsoft.Win32;
using Autodesk.Map.Metadata.Common;
using System.IO;

namespace Autodesk.Map.Metadata.Dialog
{
    public partial class MetadataTemplateImportDialog : Form
    {
        public MetadataTemplateImportDialog(ICollection<MetadataTemplate> templates)
        {
            InitializeComponent();
            // Return in the open list takes the entry (Mono's list leaves it to OK).
            _cbbName.PreviewKeyDown += (s, e) => e.IsInputKey |= e.KeyCode == Keys.Return && _cbbName.DroppedDown;
            foreach (MetadataTemplate tmp in templates)
            {
                _cbbName.Items.Add(tmp.Name);
            }
        }

        public string TemplateName
        {
            // Returns the combo text, so a typed name that is not in the list comes back
            // unchanged, and an empty string comes back if nothing was chosen.
            get { return _cbbName.Text; }
        }

        public string FilePath
        {
            get { return _txtPath.Text; }
        }

        #region Event Handles
        private void _btnFileBrowser_Click(object sender, EventArgs e)
        {
            OpenFileDialog fileBrowser = new OpenFileDialog();
            // The filter comes from a localized format string, with ".xml" passed as its single
            // argument.
            fileBrowser.Filter = string.Format(
                ResourceMgr.Instance.GetString("TemplateFileFilter"), ".xml");
            if (fileBrowser.ShowDialog() == DialogResult.OK)
            {
                _txtPath.Text = fileBrowser.FileName;
            }
        }

        private void _btnOK_Click(object sender, EventArgs e)
        {
            // A missing or empty path shows a message and returns without setting DialogResult, so
            // the dialog stays open for the user to correct the path.
            if (!File.Exists(_txtPath.Text))
            {
                MessageBox.Show(ResourceMgr.Instance.GetString("FileNotExistMessage"));
                return;
            }

            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void _btnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }
        #endregion
    }
}
