	using System;
	using System.ComponentModel;
	using System.Drawing;
	using System.Windows.Forms;

namespace Autodesk.Gis.Map.Survey.UI
{
    partial class ExportUI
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ExportUI));
            this.spMain = new System.Windows.Forms.SplitContainer();
            this.scTreeCsInfo = new System.Windows.Forms.SplitContainer();
            this.pnlDatastoreCs = new Autodesk.Gis.Map.Survey.UI.Controls.HelpPanel();
            this.tvLandXmlContent = new Autodesk.Gis.Map.Survey.UI.Controls.CustomTreeView();
            this.scPropGridInfo = new System.Windows.Forms.SplitContainer();
            this.pgLandXmlDetails = new Autodesk.Gis.Map.Survey.UI.Controls.CustomPropertyGrid();
            this.scCoordSysInfo = new System.Windows.Forms.SplitContainer();
            this.gbCoordSys = new System.Windows.Forms.GroupBox();
            this.cboCoordSys = new System.Windows.Forms.ComboBox();
            this.lblDescription = new System.Windows.Forms.Label();
            this.lblCode = new System.Windows.Forms.Label();
            this.btnEditCoordSys = new System.Windows.Forms.Button();
            this.pnlPropertiesInfo = new Autodesk.Gis.Map.Survey.UI.Controls.HelpPanel();
            this.btnHelp = new System.Windows.Forms.Button();
            this.pnlBottomSettings = new System.Windows.Forms.Panel();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOk = new System.Windows.Forms.Button();
            this.spMain.Panel1.SuspendLayout();
            this.spMain.Panel2.SuspendLayout();
            this.spMain.SuspendLayout();
            this.scTreeCsInfo.Panel1.SuspendLayout();
            this.scTreeCsInfo.Panel2.SuspendLayout();
            this.scTreeCsInfo.SuspendLayout();
            this.scPropGridInfo.Panel1.SuspendLayout();
            this.scPropGridInfo.Panel2.SuspendLayout();
            this.scPropGridInfo.SuspendLayout();
            this.scCoordSysInfo.Panel1.SuspendLayout();
            this.scCoordSysInfo.Panel2.SuspendLayout();
            this.scCoordSysInfo.SuspendLayout();
            this.gbCoordSys.SuspendLayout();
            this.pnlBottomSettings.SuspendLayout();
            this.SuspendLayout();
            // 
            // spMain
            // 
            this.spMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.spMain.Location = new System.Drawing.Point(0, 0);
            this.spMain.Name = "spMain";
            // 
            // spMain.Panel1
            // 
            this.spMain.Panel1.Controls.Add(this.scTreeCsInfo);
            // 
            // spMain.Panel2
            // 
            this.spMain.Panel2.Controls.Add(this.scPropGridInfo);
            this.spMain.Size = new System.Drawing.Size(724, 419);
            this.spMain.SplitterDistance = 362;
            this.spMain.TabIndex = 8;
            // 
            // scTreeCsInfo
            // 
            this.scTreeCsInfo.Dock = System.Windows.Forms.DockStyle.Fill;
            this.scTreeCsInfo.Location = new System.Drawing.Point(0, 0);
            this.scTreeCsInfo.Name = "scTreeCsInfo";
            this.scTreeCsInfo.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // scTreeCsInfo.Panel1
            // 
            this.scTreeCsInfo.Panel1.Controls.Add(this.pnlDatastoreCs);
            // 
            // scTreeCsInfo.Panel2
            // 
            this.scTreeCsInfo.Panel2.Controls.Add(this.tvLandXmlContent);
            this.scTreeCsInfo.Size = new System.Drawing.Size(362, 419);
            this.scTreeCsInfo.SplitterDistance = 56;
            this.scTreeCsInfo.TabIndex = 4;
            // 
            // pnlDatastoreCs
            // 
            this.pnlDatastoreCs.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlDatastoreCs.Location = new System.Drawing.Point(0, 0);
            this.pnlDatastoreCs.Name = "pnlDatastoreCs";
            this.pnlDatastoreCs.Size = new System.Drawing.Size(362, 56);
            this.pnlDatastoreCs.TabIndex = 0;
            // 
            // tvLandXmlContent
            // 
            this.tvLandXmlContent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.tvLandXmlContent.CheckBoxes = true;
            this.tvLandXmlContent.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tvLandXmlContent.ImageIndex = 0;
            this.tvLandXmlContent.Location = new System.Drawing.Point(0, 0);
            this.tvLandXmlContent.Name = "tvLandXmlContent";
            this.tvLandXmlContent.SelectedImageIndex = 0;
            this.tvLandXmlContent.Size = new System.Drawing.Size(362, 359);
            this.tvLandXmlContent.TabIndex = 3;
            this.tvLandXmlContent.ThemeColor = System.Drawing.Color.Black;
            this.tvLandXmlContent.ItemStateChanged += new Autodesk.Gis.Map.Survey.UI.Controls.CustomTreeView.ItemStateChangedEventHandler(this.tvLandXmlContent_ItemStateChanged);
            // 
            // scPropGridInfo
            // 
            this.scPropGridInfo.Dock = System.Windows.Forms.DockStyle.Fill;
            this.scPropGridInfo.Location = new System.Drawing.Point(0, 0);
            this.scPropGridInfo.Name = "scPropGridInfo";
            this.scPropGridInfo.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // scPropGridInfo.Panel1
            // 
            this.scPropGridInfo.Panel1.Controls.Add(this.pgLandXmlDetails);
            // 
            // scPropGridInfo.Panel2
            // 
            this.scPropGridInfo.Panel2.Controls.Add(this.scCoordSysInfo);
            this.scPropGridInfo.Size = new System.Drawing.Size(358, 419);
            this.scPropGridInfo.SplitterDistance = 269;
            this.scPropGridInfo.TabIndex = 6;
            // 
            // pgLandXmlDetails
            // 
            this.pgLandXmlDetails.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pgLandXmlDetails.HelpVisible = false;
            this.pgLandXmlDetails.Location = new System.Drawing.Point(0, 0);
            this.pgLandXmlDetails.Name = "pgLandXmlDetails";
            this.pgLandXmlDetails.PropertySort = System.Windows.Forms.PropertySort.Categorized;
            this.pgLandXmlDetails.Size = new System.Drawing.Size(358, 269);
            this.pgLandXmlDetails.TabIndex = 5;
            this.pgLandXmlDetails.ToolbarVisible = false;
            this.pgLandXmlDetails.SelectedGridItemChanged += new System.Windows.Forms.SelectedGridItemChangedEventHandler(this.pgLandXmlDetails_SelectedGridItemChanged);
            this.pgLandXmlDetails.PropertyValueChanged += new System.Windows.Forms.PropertyValueChangedEventHandler(this.pgLandXmlDetails_PropertyValueChanged);
            // 
            // scCoordSysInfo
            // 
            this.scCoordSysInfo.Dock = System.Windows.Forms.DockStyle.Fill;
            this.scCoordSysInfo.Location = new System.Drawing.Point(0, 0);
            this.scCoordSysInfo.Name = "scCoordSysInfo";
            this.scCoordSysInfo.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // scCoordSysInfo.Panel1
            // 
            this.scCoordSysInfo.Panel1.Controls.Add(this.gbCoordSys);
            // 
            // scCoordSysInfo.Panel2
            // 
            this.scCoordSysInfo.Panel2.Controls.Add(this.pnlPropertiesInfo);
            this.scCoordSysInfo.Size = new System.Drawing.Size(358, 146);
            this.scCoordSysInfo.SplitterDistance = 77;
            this.scCoordSysInfo.TabIndex = 0;
            // 
            // gbCoordSys
            // 
            this.gbCoordSys.Controls.Add(this.cboCoordSys);
            this.gbCoordSys.Controls.Add(this.lblDescription);
            this.gbCoordSys.Controls.Add(this.lblCode);
            this.gbCoordSys.Controls.Add(this.btnEditCoordSys);
            this.gbCoordSys.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gbCoordSys.Location = new System.Drawing.Point(0, 0);
            this.gbCoordSys.Name = "gbCoordSys";
            this.gbCoordSys.Size = new System.Drawing.Size(358, 77);
            this.gbCoordSys.TabIndex = 2;
            this.gbCoordSys.TabStop = false;
            // 
            // cboCoordSys
            // 
            this.cboCoordSys.FormattingEnabled = true;
            this.cboCoordSys.Location = new System.Drawing.Point(15, 39);
            this.cboCoordSys.Name = "cboCoordSys";
            this.cboCoordSys.Size = new System.Drawing.Size(135, 21);
            this.cboCoordSys.TabIndex = 5;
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
            this.lblDescription.Location = new System.Drawing.Point(193, 14);
            this.lblDescription.Name = "lblDescription";
            this.lblDescription.Size = new System.Drawing.Size(155, 58);
            this.lblDescription.TabIndex = 4;
            this.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblCode
            // 
            this.lblCode.AutoSize = true;
            this.lblCode.Location = new System.Drawing.Point(12, 19);
            this.lblCode.Name = "lblCode";
            this.lblCode.Size = new System.Drawing.Size(0, 13);
            this.lblCode.TabIndex = 3;
            // 
            // btnEditCoordSys
            // 
            this.btnEditCoordSys.Image = global::AcMapSurvey.Properties.Resources.CoordSys;
            this.btnEditCoordSys.Location = new System.Drawing.Point(154, 39);
            this.btnEditCoordSys.Name = "btnEditCoordSys";
            this.btnEditCoordSys.Size = new System.Drawing.Size(30, 23);
            this.btnEditCoordSys.TabIndex = 0;
            this.btnEditCoordSys.UseVisualStyleBackColor = true;
            this.btnEditCoordSys.Click += new System.EventHandler(this.btnEditCoordSys_Click);
            // 
            // pnlPropertiesInfo
            // 
            this.pnlPropertiesInfo.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlPropertiesInfo.Location = new System.Drawing.Point(0, 0);
            this.pnlPropertiesInfo.Name = "pnlPropertiesInfo";
            this.pnlPropertiesInfo.Size = new System.Drawing.Size(358, 65);
            this.pnlPropertiesInfo.TabIndex = 1;
            // 
            // btnHelp
            // 
            this.btnHelp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnHelp.Location = new System.Drawing.Point(612, 11);
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Size = new System.Drawing.Size(100, 25);
            this.btnHelp.TabIndex = 2;
            this.btnHelp.UseVisualStyleBackColor = true;
            this.btnHelp.Click += new System.EventHandler(this.btnHelp_Click);
            // 
            // pnlBottomSettings
            // 
            this.pnlBottomSettings.Controls.Add(this.btnHelp);
            this.pnlBottomSettings.Controls.Add(this.btnCancel);
            this.pnlBottomSettings.Controls.Add(this.btnOk);
            this.pnlBottomSettings.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlBottomSettings.Location = new System.Drawing.Point(0, 419);
            this.pnlBottomSettings.Name = "pnlBottomSettings";
            this.pnlBottomSettings.Size = new System.Drawing.Size(724, 47);
            this.pnlBottomSettings.TabIndex = 7;
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(506, 11);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(100, 25);
            this.btnCancel.TabIndex = 1;
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnOk
            // 
            this.btnOk.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOk.Enabled = false;
            this.btnOk.Location = new System.Drawing.Point(400, 11);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(100, 25);
            this.btnOk.TabIndex = 0;
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // ExportUI
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(724, 466);
            this.Controls.Add(this.spMain);
            this.Controls.Add(this.pnlBottomSettings);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(730, 500);
            this.Name = "ExportUI";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Load += new System.EventHandler(this.ExportUI_Load);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.ExportOptions_FormClosed);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.ExportUI_FormClosing);
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.ExportUI_HelpRequested);
            this.spMain.Panel1.ResumeLayout(false);
            this.spMain.Panel2.ResumeLayout(false);
            this.spMain.ResumeLayout(false);
            this.scTreeCsInfo.Panel1.ResumeLayout(false);
            this.scTreeCsInfo.Panel2.ResumeLayout(false);
            this.scTreeCsInfo.ResumeLayout(false);
            this.scPropGridInfo.Panel1.ResumeLayout(false);
            this.scPropGridInfo.Panel2.ResumeLayout(false);
            this.scPropGridInfo.ResumeLayout(false);
            this.scCoordSysInfo.Panel1.ResumeLayout(false);
            this.scCoordSysInfo.Panel2.ResumeLayout(false);
            this.scCoordSysInfo.ResumeLayout(false);
            this.gbCoordSys.ResumeLayout(false);
            this.gbCoordSys.PerformLayout();
            this.pnlBottomSettings.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.SplitContainer spMain;
        private Autodesk.Gis.Map.Survey.UI.Controls.CustomTreeView tvLandXmlContent;

        private System.Windows.Forms.Button btnHelp;
        private System.Windows.Forms.Panel pnlBottomSettings;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOk;
        private Autodesk.Gis.Map.Survey.UI.Controls.CustomPropertyGrid pgLandXmlDetails;
        private System.Windows.Forms.SplitContainer scTreeCsInfo;
        private Autodesk.Gis.Map.Survey.UI.Controls.HelpPanel pnlDatastoreCs;
        private System.Windows.Forms.SplitContainer scPropGridInfo;
        private System.Windows.Forms.SplitContainer scCoordSysInfo;
        private System.Windows.Forms.GroupBox gbCoordSys;
        private System.Windows.Forms.Label lblDescription;
        private System.Windows.Forms.Label lblCode;
        private System.Windows.Forms.Button btnEditCoordSys;
        private Autodesk.Gis.Map.Survey.UI.Controls.HelpPanel pnlPropertiesInfo;
        private System.Windows.Forms.ComboBox cboCoordSys;
    }
}
