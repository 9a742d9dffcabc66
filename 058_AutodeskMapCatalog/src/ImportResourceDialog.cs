/*
 * Asks whether an import should open a map file directly or append metadata to the current
 * resource, using two radio buttons inside a table layout with OK, Cancel and Help buttons. Both
 * radio handlers keep one field in step with the selection, and IsDirectOpen returns that field.
 * Help opens a fixed help topic.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Autodesk.Map.Catalog
{
    /// <summary>
    /// The dialog for the Import Metadata options
    /// </summary>
    public class ImportResourceDialog : Form
    {
        private RadioButton _rbDirectOpen;
        private RadioButton _rbAppendMetadata;
        private GroupBox groupBox1;
        private Button _btnOk;
        private Button _btnCancel;
        private Button _btnHelp;
        private TableLayoutPanel tableLayoutPanel1;
        private System.ComponentModel.Container components;
        /// <summary>
        /// Mirrors the radio selection; the field defaults to false until the constructor sets it.
        /// </summary>
        private bool _isDirectOpen;

        /// <summary>
        /// Constructor
        /// </summary>
        public ImportResourceDialog()
        {
            InitializeComponent();
            // _rbDirectOpen is checked before its handler is attached, so no event updates the
            // field during setup; without this line IsDirectOpen would start as false.
            _isDirectOpen = true;
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ImportResourceDialog));
            this._rbDirectOpen = new RadioButton();
            this._rbAppendMetadata = new RadioButton();
            this.groupBox1 = new GroupBox();
            this._btnOk = new Button();
            this._btnCancel = new Button();
            this._btnHelp = new Button();
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // _rbDirectOpen
            // 
            resources.ApplyResources(this._rbDirectOpen, "_rbDirectOpen");
            this._rbDirectOpen.Checked = true;
            this.tableLayoutPanel1.SetColumnSpan(this._rbDirectOpen, 4);
            this._rbDirectOpen.Name = "_rbDirectOpen";
            this._rbDirectOpen.TabStop = true;
            this._rbDirectOpen.UseVisualStyleBackColor = true;
            this._rbDirectOpen.CheckedChanged += new EventHandler(this._rbDirectOpen_CheckedChanged);
            // 
            // _rbAppendMetadata
            // 
            resources.ApplyResources(this._rbAppendMetadata, "_rbAppendMetadata");
            this.tableLayoutPanel1.SetColumnSpan(this._rbAppendMetadata, 4);
            this._rbAppendMetadata.Name = "_rbAppendMetadata";
            this._rbAppendMetadata.UseVisualStyleBackColor = true;
            this._rbAppendMetadata.CheckedChanged += new EventHandler(this._rbAppendMetadata_CheckedChanged);
            // 
            // groupBox1
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.groupBox1, 4);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // _btnOk
            // 
            resources.ApplyResources(this._btnOk, "_btnOk");
            this._btnOk.DialogResult = DialogResult.OK;
            this._btnOk.Name = "_btnOk";
            this._btnOk.UseVisualStyleBackColor = true;
            // 
            // _btnCancel
            // 
            resources.ApplyResources(this._btnCancel, "_btnCancel");
            this._btnCancel.DialogResult = DialogResult.Cancel;
            this._btnCancel.Name = "_btnCancel";
            this._btnCancel.UseVisualStyleBackColor = true;
            // 
            // _btnHelp
            // 
            resources.ApplyResources(this._btnHelp, "_btnHelp");
            this._btnHelp.Name = "_btnHelp";
            this._btnHelp.UseVisualStyleBackColor = true;
            this._btnHelp.Click += new EventHandler(this._btnHelp_Click);
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(this._btnOk, 1, 5);
            this.tableLayoutPanel1.Controls.Add(this._rbDirectOpen, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this._rbAppendMetadata, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.groupBox1, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this._btnHelp, 3, 5);
            this.tableLayoutPanel1.Controls.Add(this._btnCancel, 2, 5);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // ImportResourceDialog
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ControlBox = false;
            this.Controls.Add(this.tableLayoutPanel1);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.Name = "ImportResourceDialog";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Import directly open a map file or append to the current working resource.
        /// the default is directly open a map file.
        /// </summary>
        public bool IsDirectOpen
        {
            // Holds the last selection whether the dialog closed with OK or Cancel.
            get { return _isDirectOpen; }
        }

        /// <summary>
        /// Cheked if this radio button checked
        /// </summary>
        private void _rbDirectOpen_CheckedChanged(object sender, EventArgs e)
        {
            // Switching radios raises both handlers, and each writes the same value, so their
            // order does not matter. Choosing append gives false here and !true, also false, in
            // the other handler.
            _isDirectOpen = _rbDirectOpen.Checked;
        }

        /// <summary>
        /// Cheked if this radio button checked
        /// </summary>
        private void _rbAppendMetadata_CheckedChanged(object sender, EventArgs e)
        {
            _isDirectOpen = !_rbAppendMetadata.Checked;
        }

        private void _btnHelp_Click(object sender, EventArgs e)
        {
            // Opens the help topic under this fixed key.
            MetadataViewerUtils.ShowHelp("import_metadata_dialog_box");
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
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
    }
}
