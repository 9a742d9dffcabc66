using System;
using System.ComponentModel;
using System.Drawing;
using System.Resources;
using System.Windows.Forms;

namespace Autodesk.Gis.Map.Survey.UI
{
    partial class AsciiImportUI
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.GroupBox gbCoordSys;
        private System.Windows.Forms.Button btnEditCoordSys;
        private System.Windows.Forms.Button btnHelp;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOk;
        private System.Windows.Forms.GroupBox gbFileLocation;
        private System.Windows.Forms.Button btnBrowse;
        private System.Windows.Forms.TextBox txtFileLocation;
        private System.Windows.Forms.GroupBox gbFormating;
        private System.Windows.Forms.ListView lstvPreview;
        private System.Windows.Forms.Label lblElevation;
        private System.Windows.Forms.ComboBox cboElevation;
        private System.Windows.Forms.ComboBox cboFormat;
        private System.Windows.Forms.Label lblCode;
        private System.Windows.Forms.Label lblDescription;
        private System.Windows.Forms.Label lblSelFormatting;
        private System.Windows.Forms.Label lblPreview;
        private System.Windows.Forms.ComboBox cboCoordSys;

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
            ComponentResourceManager resources = new ComponentResourceManager(typeof(AsciiImportUI));
            this.gbCoordSys = new System.Windows.Forms.GroupBox();
            this.cboCoordSys = new System.Windows.Forms.ComboBox();
            this.lblDescription = new System.Windows.Forms.Label();
            this.lblCode = new System.Windows.Forms.Label();
            this.btnEditCoordSys = new System.Windows.Forms.Button();
            this.btnHelp = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOk = new System.Windows.Forms.Button();
            this.gbFileLocation = new System.Windows.Forms.GroupBox();
            this.btnBrowse = new System.Windows.Forms.Button();
            this.txtFileLocation = new System.Windows.Forms.TextBox();
            this.gbFormating = new System.Windows.Forms.GroupBox();
            this.lblSelFormatting = new System.Windows.Forms.Label();
            this.lblPreview = new System.Windows.Forms.Label();
            this.lstvPreview = new System.Windows.Forms.ListView();
            this.lblElevation = new System.Windows.Forms.Label();
            this.cboElevation = new System.Windows.Forms.ComboBox();
            this.cboFormat = new System.Windows.Forms.ComboBox();
            this.gbCoordSys.SuspendLayout();
            this.gbFileLocation.SuspendLayout();
            this.gbFormating.SuspendLayout();
            this.SuspendLayout();
            // 
            // gbCoordSys
            // 
            this.gbCoordSys.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.gbCoordSys.Controls.Add(this.cboCoordSys);
            this.gbCoordSys.Controls.Add(this.lblDescription);
            this.gbCoordSys.Controls.Add(this.lblCode);
            this.gbCoordSys.Controls.Add(this.btnEditCoordSys);
            this.gbCoordSys.Location = new System.Drawing.Point(12, 293);
            this.gbCoordSys.Name = "gbCoordSys";
            this.gbCoordSys.Size = new System.Drawing.Size(473, 90);
            this.gbCoordSys.TabIndex = 12;
            this.gbCoordSys.TabStop = false;
            // 
            // cboCoordSys
            // 
            this.cboCoordSys.FormattingEnabled = true;
            this.cboCoordSys.Location = new System.Drawing.Point(15, 40);
            this.cboCoordSys.Name = "cboCoordSys";
            this.cboCoordSys.Size = new System.Drawing.Size(189, 21);
            this.cboCoordSys.TabIndex = 6;
            this.cboCoordSys.SelectedIndexChanged += new System.EventHandler(this.cboCoordSys_SelectedIndexChanged);
            this.cboCoordSys.Leave += new System.EventHandler(this.cboCoordSys_Leave);
            this.cboCoordSys.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.cboCoordSys_KeyPress);
            this.cboCoordSys.TextUpdate += new System.EventHandler(this.cboCoordSys_TextUpdate);
            // 
            // lblDescription
            // 
            this.lblDescription.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.lblDescription.Location = new System.Drawing.Point(238, 16);
            this.lblDescription.Name = "lblDescription";
            this.lblDescription.Size = new System.Drawing.Size(223, 64);
            this.lblDescription.TabIndex = 5;
            this.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblCode
            // 
            this.lblCode.AutoSize = true;
            this.lblCode.Location = new System.Drawing.Point(12, 20);
            this.lblCode.Name = "lblCode";
            this.lblCode.Size = new System.Drawing.Size(0, 13);
            this.lblCode.TabIndex = 4;
            // 
            // btnEditCoordSys
            // 
            this.btnEditCoordSys.Image = global::AcMapSurvey.Properties.Resources.CoordSys;
            this.btnEditCoordSys.Location = new System.Drawing.Point(207, 40);
            this.btnEditCoordSys.Name = "btnEditCoordSys";
            this.btnEditCoordSys.Size = new System.Drawing.Size(30, 23);
            this.btnEditCoordSys.TabIndex = 0;
            this.btnEditCoordSys.UseVisualStyleBackColor = true;
            this.btnEditCoordSys.Click += new System.EventHandler(this.btnEditCoordSys_Click);
            // 
            // btnHelp
            // 
            this.btnHelp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnHelp.Location = new System.Drawing.Point(385, 394);
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Size = new System.Drawing.Size(100, 25);
            this.btnHelp.TabIndex = 17;
            this.btnHelp.UseVisualStyleBackColor = true;
            this.btnHelp.Click += new System.EventHandler(this.btnHelp_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(282, 394);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(100, 25);
            this.btnCancel.TabIndex = 16;
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnOk
            // 
            this.btnOk.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOk.Enabled = false;
            this.btnOk.Location = new System.Drawing.Point(176, 394);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(100, 25);
            this.btnOk.TabIndex = 15;
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // gbFileLocation
            // 
            this.gbFileLocation.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.gbFileLocation.Controls.Add(this.btnBrowse);
            this.gbFileLocation.Controls.Add(this.txtFileLocation);
            this.gbFileLocation.Location = new System.Drawing.Point(12, 11);
            this.gbFileLocation.Name = "gbFileLocation";
            this.gbFileLocation.Size = new System.Drawing.Size(473, 61);
            this.gbFileLocation.TabIndex = 18;
            this.gbFileLocation.TabStop = false;
            // 
            // btnBrowse
            // 
            this.btnBrowse.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnBrowse.Location = new System.Drawing.Point(421, 23);
            this.btnBrowse.Name = "btnBrowse";
            this.btnBrowse.Size = new System.Drawing.Size(40, 23);
            this.btnBrowse.TabIndex = 1;
            this.btnBrowse.Text = "...";
            this.btnBrowse.UseVisualStyleBackColor = true;
            this.btnBrowse.Click += new System.EventHandler(this.btnBrowse_Click);
            // 
            // txtFileLocation
            // 
            this.txtFileLocation.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.txtFileLocation.Location = new System.Drawing.Point(15, 25);
            this.txtFileLocation.Name = "txtFileLocation";
            this.txtFileLocation.ReadOnly = true;
            this.txtFileLocation.Size = new System.Drawing.Size(400, 20);
            this.txtFileLocation.TabIndex = 0;
            // 
            // gbFormating
            // 
            this.gbFormating.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.gbFormating.Controls.Add(this.lblSelFormatting);
            this.gbFormating.Controls.Add(this.lblPreview);
            this.gbFormating.Controls.Add(this.lstvPreview);
            this.gbFormating.Controls.Add(this.lblElevation);
            this.gbFormating.Controls.Add(this.cboElevation);
            this.gbFormating.Controls.Add(this.cboFormat);
            this.gbFormating.Location = new System.Drawing.Point(12, 79);
            this.gbFormating.Name = "gbFormating";
            this.gbFormating.Size = new System.Drawing.Size(473, 208);
            this.gbFormating.TabIndex = 19;
            this.gbFormating.TabStop = false;
            // 
            // lblSelFormatting
            // 
            this.lblSelFormatting.AutoSize = true;
            this.lblSelFormatting.Location = new System.Drawing.Point(12, 18);
            this.lblSelFormatting.Name = "lblSelFormatting";
            this.lblSelFormatting.Size = new System.Drawing.Size(0, 13);
            this.lblSelFormatting.TabIndex = 5;
            // 
            // lblPreview
            // 
            this.lblPreview.AutoSize = true;
            this.lblPreview.Location = new System.Drawing.Point(12, 63);
            this.lblPreview.Name = "lblPreview";
            this.lblPreview.Size = new System.Drawing.Size(0, 13);
            this.lblPreview.TabIndex = 4;
            // 
            // lstvPreview
            // 
            this.lstvPreview.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.lstvPreview.GridLines = true;
            this.lstvPreview.Location = new System.Drawing.Point(15, 80);
            this.lstvPreview.Name = "lstvPreview";
            this.lstvPreview.Size = new System.Drawing.Size(446, 115);
            this.lstvPreview.TabIndex = 3;
            this.lstvPreview.UseCompatibleStateImageBehavior = false;
            this.lstvPreview.View = System.Windows.Forms.View.Details;
            // 
            // lblElevation
            // 
            this.lblElevation.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.lblElevation.AutoSize = true;
            this.lblElevation.Location = new System.Drawing.Point(278, 18);
            this.lblElevation.Name = "lblElevation";
            this.lblElevation.Size = new System.Drawing.Size(0, 13);
            this.lblElevation.TabIndex = 2;
            // 
            // cboElevation
            // 
            this.cboElevation.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cboElevation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboElevation.FormattingEnabled = true;
            this.cboElevation.Location = new System.Drawing.Point(281, 36);
            this.cboElevation.Name = "cboElevation";
            this.cboElevation.Size = new System.Drawing.Size(180, 21);
            this.cboElevation.TabIndex = 1;
            // 
            // cboFormat
            // 
            this.cboFormat.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.cboFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboFormat.FormattingEnabled = true;
            this.cboFormat.Location = new System.Drawing.Point(15, 36);
            this.cboFormat.Name = "cboFormat";
            this.cboFormat.Size = new System.Drawing.Size(234, 21);
            this.cboFormat.Sorted = true;
            this.cboFormat.TabIndex = 0;
            this.cboFormat.SelectedIndexChanged += new System.EventHandler(this.cboFormat_SelectedIndexChanged);
            // 
            // AsciiImportUI
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(497, 426);
            this.Controls.Add(this.gbFormating);
            this.Controls.Add(this.gbFileLocation);
            this.Controls.Add(this.btnHelp);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.gbCoordSys);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(497, 460);
            this.Name = "AsciiImportUI";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Load += new System.EventHandler(this.AsciiImportUI_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.AsciiImportUI_FormClosing);
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.AsciiImportUI_HelpRequested);
            this.gbCoordSys.ResumeLayout(false);
            this.gbCoordSys.PerformLayout();
            this.gbFileLocation.ResumeLayout(false);
            this.gbFileLocation.PerformLayout();
            this.gbFormating.ResumeLayout(false);
            this.gbFormating.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

    }
}
