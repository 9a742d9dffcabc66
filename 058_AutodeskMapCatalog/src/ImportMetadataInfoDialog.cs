/*
 * Displays an information icon beside a list of resource names handed to the constructor, plus a
 * check box and one button that closes the dialog with Cancel. The caller builds the dialog with
 * the names and can read or preset IsShowAgain, which reports the check box in inverted form.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Autodesk.Map.Catalog
{
    /// <summary>
    /// The informational dialog for Import MetadataSources
    /// </summary>
    public class ImportMetadataInfoDialog : Form
    {
        private PictureBox _pbInfoIcon;
        private Label label1;
        private ListBox _lbResources;
        private CheckBox _cbShowAgain;
        private Button _btnColse;
        private System.ComponentModel.Container components;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="resList">List of resources' names</param>
        public ImportMetadataInfoDialog(System.Collections.Generic.List<string> resList)
        {
            InitializeComponent ();
            // InitializeComponent must run first, or _lbResources is still null here; a null
            // resList throws at ToArray.
            _lbResources.Items.Clear();
            _lbResources.Items.AddRange(resList.ToArray());
        }

        /// <summary>
        /// If is true then display the dialog again next time.
        /// </summary>
        public bool IsShowAgain
        {
            // Checked means do not show again, so a checked box yields false.
            get { return !_cbShowAgain.Checked; }
            set { _cbShowAgain.Checked = !value; }
        }

        /// <summary>
        /// Creates and lays out the dialog's controls.
        /// </summary>
        public void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ImportMetadataInfoDialog));
            this._pbInfoIcon = new PictureBox();
            this.label1 = new Label();
            this._lbResources = new ListBox();
            this._cbShowAgain = new CheckBox();
            this._btnColse = new Button();
            ((System.ComponentModel.ISupportInitialize)(this._pbInfoIcon)).BeginInit();
            this.SuspendLayout();
            // 
            // _pbInfoIcon
            // 
            resources.ApplyResources(this._pbInfoIcon, "_pbInfoIcon");
            this._pbInfoIcon.Name = "_pbInfoIcon";
            this._pbInfoIcon.TabStop = false;
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // _lbResources
            // 
            this._lbResources.FormattingEnabled = true;
            resources.ApplyResources(this._lbResources, "_lbResources");
            this._lbResources.Name = "_lbResources";
            // 
            // _cbShowAgain
            // 
            resources.ApplyResources(this._cbShowAgain, "_cbShowAgain");
            this._cbShowAgain.Name = "_cbShowAgain";
            this._cbShowAgain.UseVisualStyleBackColor = true;
            // 
            // _btnColse
            // 
            this._btnColse.DialogResult = DialogResult.Cancel;
            resources.ApplyResources(this._btnColse, "_btnColse");
            this._btnColse.Name = "_btnColse";
            this._btnColse.UseVisualStyleBackColor = true;
            // 
            // ImportMetadataInfoDialog
            // 
            this.AcceptButton = this._btnColse;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.CancelButton = this._btnColse;
            this.ControlBox = false;
            this.Controls.Add(this._btnColse);
            this.Controls.Add(this._cbShowAgain);
            this.Controls.Add(this._lbResources);
            this.Controls.Add(this.label1);
            this.Controls.Add(this._pbInfoIcon);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ImportMetadataInfoDialog";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.SizeGripStyle = SizeGripStyle.Hide;
            this.Load += new EventHandler(this.ImportMetadataInfoDialog_Load);
            ((System.ComponentModel.ISupportInitialize)(this._pbInfoIcon)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// Wired to Load in InitializeComponent, so the system information icon is assigned once
        /// the form is about to be shown, not at construction.
        /// </summary>
        public void ImportMetadataInfoDialog_Load(object sender, EventArgs e)
        {
            _pbInfoIcon.Image = SystemIcons.Information.ToBitmap();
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
                    // Only managed components are released here, and only when disposing is true.
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
    }
}
