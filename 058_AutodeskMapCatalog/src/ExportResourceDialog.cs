// 058's missing export dialog, written from its caller (MetadataViewer's export command): the folder the metadata
// files go to and what is exported (the selected resource only, or the drawing's feature sources and object classes).
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Autodesk.Map.Catalog
{
    /// <summary>
    /// Modal, fixed-size form: the caller shows it, then on OK reads ExportPath and ExportFilter.
    /// It closes with OK only when the path names an existing folder.
    /// </summary>
    public class ExportResourceDialog : Form
    {
        private readonly TextBox _tbExportPath = new TextBox { Name = "_tbExportPath", Location = new Point(12, 12), Width = 300 };
        private readonly Button _btnBrowse = new Button { Name = "_btnBrowse", Text = "...", Location = new Point(318, 10), Width = 30 };
        private readonly CheckBox _cbSelected = new CheckBox { Name = "_cbSelected", Text = "Selected resource only", Location = new Point(12, 44), Width = 300 };
        /// <summary>
        /// Feature sources and object classes start checked, and the selected-resource box starts
        /// unchecked.
        /// </summary>
        private readonly CheckBox _cbFeatureSource = new CheckBox { Name = "_cbFeatureSource", Text = "Feature sources", Location = new Point(12, 70), Width = 300, Checked = true };
        private readonly CheckBox _cbObjectClass = new CheckBox { Name = "_cbObjectClass", Text = "Object classes", Location = new Point(12, 96), Width = 300, Checked = true };
        /// <summary>
        /// A button with a DialogResult sets the form's DialogResult when clicked, which closes a
        /// modal form and raises the FormClosing check below.
        /// </summary>
        private readonly Button _btnOk = new Button { Name = "_btnOk", Text = "OK", DialogResult = DialogResult.OK, Location = new Point(192, 130) };
        private readonly Button _btnCancel = new Button { Name = "_btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(273, 130) };
        /// <summary>
        /// One filter object lives as long as the dialog, and ExportFilter refills and returns this
        /// same instance on every read.
        /// </summary>
        private readonly ResourceExportFilter _filter = new ResourceExportFilter();

        public ExportResourceDialog()
        {
            Text = ResourceMgr.Instance.GetString("ExportResourceDialog.Title");
            ClientSize = new Size(360, 165);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            ShowInTaskbar = false;
            AcceptButton = _btnOk;
            CancelButton = _btnCancel;
            Controls.AddRange(new Control[] { _tbExportPath, _btnBrowse, _cbSelected, _cbFeatureSource, _cbObjectClass, _btnOk, _btnCancel });
            _btnBrowse.Click += delegate
            {
                // The chosen folder replaces the typed text only on OK, so cancelling the browser
                // keeps whatever was typed.
                using (FolderBrowserDialog dlg = new FolderBrowserDialog())
                    if (dlg.ShowDialog(this) == DialogResult.OK) _tbExportPath.Text = dlg.SelectedPath;
            };
            // Only an OK close is checked, so Cancel, Escape or the close box leave at once. An
            // empty or unknown path fails Directory.Exists.
            FormClosing += delegate(object sender, FormClosingEventArgs e)
            {
                // OK needs an existing folder.
                if (DialogResult == DialogResult.OK && !System.IO.Directory.Exists(_tbExportPath.Text))
                {
                    MetadataViewerUtils.PushError(ResourceMgr.Instance.GetString("MetadataViewer.FolderConnect.InvalidFolder"));
                    // Cancelling the close keeps the dialog open so the path can be changed. The
                    // message goes to the active drawing's command line.
                    e.Cancel = true;
                }
            };
        }

        /// <summary>The resource the export starts from (the one selected in the tree).</summary>
        public Resource.Resource ExportResource { get; set; }

        public string ExportPath
        {
            // The path is returned as typed, neither trimmed nor made absolute.
            get { return _tbExportPath.Text; }
            set { _tbExportPath.Text = value; }
        }

        public ResourceExportFilter ExportFilter
        {
            get
            {
                // The flags are copied from the check boxes at each read, so a reference kept from
                // an earlier read also changes, being the same object.
                _filter.IsExportSelected = _cbSelected.Checked;
                _filter.IsExportFeatureSource = _cbFeatureSource.Checked;
                _filter.IsExportObjectClass = _cbObjectClass.Checked;
                return _filter;
            }
        }
    }
}
