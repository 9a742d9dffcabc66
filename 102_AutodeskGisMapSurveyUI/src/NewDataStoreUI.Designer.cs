using Autodesk.Gis.Map.ToolUtils;
namespace Autodesk.Gis.Map.Survey.UI
{
    partial class NewDataStoreUI
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(NewDataStoreUI));
            this.gbFilePath = new System.Windows.Forms.GroupBox();
            this.txtFileLocation = new System.Windows.Forms.TextBox();
            this.btnBrowse = new System.Windows.Forms.Button();
            this.gbCoordSys = new System.Windows.Forms.GroupBox();
            this.lblDescription = new System.Windows.Forms.Label();
            this.lblCode = new System.Windows.Forms.Label();
            this.cboCoordSys = new System.Windows.Forms.ComboBox();
            this.btnEditCoordSys = new System.Windows.Forms.Button();
            this.btnHelp = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOk = new System.Windows.Forms.Button();
            this.gbFilePath.SuspendLayout();
            this.gbCoordSys.SuspendLayout();
            this.SuspendLayout();
            // 
            // gbFilePath
            // 
            this.gbFilePath.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.gbFilePath.Controls.Add(this.txtFileLocation);
            this.gbFilePath.Controls.Add(this.btnBrowse);
            this.gbFilePath.Location = new System.Drawing.Point(12, 10);
            this.gbFilePath.Name = "gbFilePath";
            this.gbFilePath.Size = new System.Drawing.Size(333, 57);
            this.gbFilePath.TabIndex = 0;
            this.gbFilePath.TabStop = false;
            // 
            // txtFileLocation
            // 
            this.txtFileLocation.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.txtFileLocation.Location = new System.Drawing.Point(15, 21);
            this.txtFileLocation.Name = "txtFileLocation";
            this.txtFileLocation.Size = new System.Drawing.Size(260, 20);
            this.txtFileLocation.TabIndex = 1;
            this.txtFileLocation.TextChanged += new System.EventHandler(this.txtFileLocation_TextChanged);
            // 
            // btnBrowse
            // 
            this.btnBrowse.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnBrowse.Location = new System.Drawing.Point(281, 19);
            this.btnBrowse.Name = "btnBrowse";
            this.btnBrowse.Size = new System.Drawing.Size(40, 23);
            this.btnBrowse.TabIndex = 0;
            this.btnBrowse.Text = "...";
            this.btnBrowse.UseVisualStyleBackColor = true;
            this.btnBrowse.Click += new System.EventHandler(this.btnBrowse_Click);
            // 
            // gbCoordSys
            // 
            this.gbCoordSys.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.gbCoordSys.Controls.Add(this.lblDescription);
            this.gbCoordSys.Controls.Add(this.lblCode);
            this.gbCoordSys.Controls.Add(this.cboCoordSys);
            this.gbCoordSys.Controls.Add(this.btnEditCoordSys);
            this.gbCoordSys.Location = new System.Drawing.Point(12, 73);
            this.gbCoordSys.Name = "gbCoordSys";
            this.gbCoordSys.Size = new System.Drawing.Size(333, 118);
            this.gbCoordSys.TabIndex = 1;
            this.gbCoordSys.TabStop = false;
            // 
            // lblDescription
            // 
            this.lblDescription.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblDescription.Location = new System.Drawing.Point(14, 67);
            this.lblDescription.Name = "lblDescription";
            this.lblDescription.Size = new System.Drawing.Size(307, 43);
            this.lblDescription.TabIndex = 4;
            // 
            // lblCode
            // 
            this.lblCode.AutoSize = true;
            this.lblCode.Location = new System.Drawing.Point(12, 15);
            this.lblCode.Name = "lblCode";
            this.lblCode.Size = new System.Drawing.Size(0, 13);
            this.lblCode.TabIndex = 3;
            // 
            // cboCoordSys
            // 
            this.cboCoordSys.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.cboCoordSys.FormattingEnabled = true;
            this.cboCoordSys.Location = new System.Drawing.Point(15, 36);
            this.cboCoordSys.Name = "cboCoordSys";
            this.cboCoordSys.Size = new System.Drawing.Size(270, 21);
            this.cboCoordSys.TabIndex = 1;
            this.cboCoordSys.SelectedIndexChanged += new System.EventHandler(this.cboCoordSys_SelectedIndexChanged);
            this.cboCoordSys.Leave += new System.EventHandler(this.cboCoordSys_Leave);
            this.cboCoordSys.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.cboCoordSys_KeyPress);
            this.cboCoordSys.TextUpdate += new System.EventHandler(this.cboCoordSys_TextUpdate);
            // 
            // btnEditCoordSys
            // 
            this.btnEditCoordSys.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnEditCoordSys.Image = global::AcMapSurvey.Properties.Resources.CoordSys;
            this.btnEditCoordSys.Location = new System.Drawing.Point(291, 34);
            this.btnEditCoordSys.Name = "btnEditCoordSys";
            this.btnEditCoordSys.Size = new System.Drawing.Size(30, 23);
            this.btnEditCoordSys.TabIndex = 0;
            this.btnEditCoordSys.UseVisualStyleBackColor = true;
            this.btnEditCoordSys.Click += new System.EventHandler(this.btnEditCoordSys_Click);
            // 
            // btnHelp
            // 
            this.btnHelp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnHelp.Location = new System.Drawing.Point(245, 197);
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Size = new System.Drawing.Size(100, 25);
            this.btnHelp.TabIndex = 10;
            this.btnHelp.UseVisualStyleBackColor = true;
            this.btnHelp.Click += new System.EventHandler(this.btnHelp_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(139, 197);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(100, 25);
            this.btnCancel.TabIndex = 9;
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnOk
            // 
            this.btnOk.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOk.Enabled = false;
            this.btnOk.Location = new System.Drawing.Point(33, 197);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(100, 25);
            this.btnOk.TabIndex = 8;
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // NewDataStoreUI
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(357, 228);
            this.Controls.Add(this.btnHelp);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.gbCoordSys);
            this.Controls.Add(this.gbFilePath);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(365, 262);
            this.Name = "NewDataStoreUI";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Load += new System.EventHandler(this.NewDataStoreUI_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.NewDataStoreUI_FormClosing);
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.NewDataStoreUI_HelpRequested);
            this.gbFilePath.ResumeLayout(false);
            this.gbFilePath.PerformLayout();
            this.gbCoordSys.ResumeLayout(false);
            this.gbCoordSys.PerformLayout();
            this.ResumeLayout(false);

		}

		#endregion

        private System.Windows.Forms.GroupBox gbFilePath;
        private System.Windows.Forms.TextBox txtFileLocation;
        private System.Windows.Forms.Button btnBrowse;
        private System.Windows.Forms.GroupBox gbCoordSys;
        private System.Windows.Forms.Button btnEditCoordSys;
        private System.Windows.Forms.ComboBox cboCoordSys;
        private System.Windows.Forms.Button btnHelp;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOk;
        private System.Windows.Forms.Label lblCode;
        private System.Windows.Forms.Label lblDescription;
	}
}
