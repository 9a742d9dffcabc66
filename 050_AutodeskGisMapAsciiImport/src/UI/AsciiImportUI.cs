/*
 * Collects the settings for importing a delimited survey-point text file as blocks into the active
 * drawing. The settings are the source file, the file format, elevation units, the coordinate
 * system, the target block, and which block attribute receives each file column. The constructor
 * fills the combo boxes and makes sure the default block exists. It then builds a preview of the
 * file through the shared AsciiImportProcessor. Changing the file, format, block or coordinate
 * system rebuilds the preview, the attribute mapping and the OK button state. A successful OK
 * writes a coordinate converter, block units, block name and mappings into that processor and
 * closes the dialog with DialogResult.OK. Load and FormClosing restore and save the dialog bounds
 * and the last used coordinate system through setup keys.
 */
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.IO;

using Autodesk.Gis.Map.AsciiImport.Utils;
using Autodesk.Gis.Map.AsciiImport;
using Autodesk.Gis.Map.DataConnect.UI;
using Autodesk.Gis.Map.UI;
using Autodesk.Gis.Map.Shared;

using OSGeo.MapGuide;

using Autodesk.Gis.Map.ToolUtils;

using Autodesk.Gis.Map.Shared.AsciiImport;
using Autodesk.Gis.Map.Shared.Controls;

using Autodesk.Gis.Map.AsciiImport.Controls;

namespace Autodesk.Gis.Map.AsciiImport.UI
{
    internal class AsciiImportUI : System.Windows.Forms.Form
    {
        #region Definition Section
        #region Constants
        /// <summary>
        /// DefineDefaultBlock creates this block when the drawing lacks it, and FillCombos
        /// preselects it. btnOk_Click sets importer.IsDefaultBlock when this name is the chosen
        /// block.
        /// </summary>
        private const string defaultBlockName = "Map_Survey_Point";
        #endregion
        #region Windows Form Designer generated code

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.ComboBox cboElevation;
        private System.Windows.Forms.Button btnHelp;
        private System.Windows.Forms.Button btnBrowse;
        private System.Windows.Forms.TextBox txtFileLocation;
        private System.Windows.Forms.GroupBox gbFormating;
        private System.Windows.Forms.ListView lstvPreview;
        private System.Windows.Forms.Label lblElevation;
        private ComboBox cboFormat;
        private GroupBox gbFileLocation;
        private Button btnOk;
        private Label lblDescription;
        private Label lblCode;
        private Button btnEditCoordSys;
        private GroupBox gbCoordSys;
        private GroupBox gbCreateBlock;
        private CustomComboListView lstvMapping;
        private ColumnHeader chlstTagName;
        private ColumnHeader chlstValue;
        private ComboBox cboBlockName;
        private Label lblBlockName;
        private Label lblSelFormatting;
        private Label lblPreview;
        private ComboBox cboCoordSys;
        protected override void Dispose(bool disposing)
        {
            if (disposing && ( components != null ))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(AsciiImportUI));
            this.btnCancel = new System.Windows.Forms.Button();
            this.cboElevation = new System.Windows.Forms.ComboBox();
            this.btnHelp = new System.Windows.Forms.Button();
            this.btnBrowse = new System.Windows.Forms.Button();
            this.txtFileLocation = new System.Windows.Forms.TextBox();
            this.gbFormating = new System.Windows.Forms.GroupBox();
            this.lblSelFormatting = new System.Windows.Forms.Label();
            this.lblPreview = new System.Windows.Forms.Label();
            this.lstvPreview = new System.Windows.Forms.ListView();
            this.lblElevation = new System.Windows.Forms.Label();
            this.cboFormat = new System.Windows.Forms.ComboBox();
            this.gbFileLocation = new System.Windows.Forms.GroupBox();
            this.btnOk = new System.Windows.Forms.Button();
            this.lblDescription = new System.Windows.Forms.Label();
            this.lblCode = new System.Windows.Forms.Label();
            this.btnEditCoordSys = new System.Windows.Forms.Button();
            this.gbCoordSys = new System.Windows.Forms.GroupBox();
            this.cboCoordSys = new System.Windows.Forms.ComboBox();
            this.gbCreateBlock = new System.Windows.Forms.GroupBox();
            this.cboBlockName = new System.Windows.Forms.ComboBox();
            this.lblBlockName = new System.Windows.Forms.Label();
            this.lstvMapping = new CustomComboListView();
            this.chlstTagName = new System.Windows.Forms.ColumnHeader();
            this.chlstValue = new System.Windows.Forms.ColumnHeader();
            this.gbFormating.SuspendLayout();
            this.gbFileLocation.SuspendLayout();
            this.gbCoordSys.SuspendLayout();
            this.gbCreateBlock.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point( 269, 584 );
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size( 100, 25 );
            this.btnCancel.TabIndex = 22;
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // cboElevation
            // 
            this.cboElevation.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cboElevation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboElevation.FormattingEnabled = true;
            this.cboElevation.Location = new System.Drawing.Point( 272, 35 );
            this.cboElevation.Name = "cboElevation";
            this.cboElevation.Size = new System.Drawing.Size( 189, 21 );
            this.cboElevation.TabIndex = 1;
            // 
            // btnHelp
            // 
            this.btnHelp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnHelp.Location = new System.Drawing.Point( 375, 584 );
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Size = new System.Drawing.Size( 100, 25 );
            this.btnHelp.TabIndex = 23;
            this.btnHelp.UseVisualStyleBackColor = true;
            this.btnHelp.Click += new System.EventHandler( this.btnHelp_Click );
            // 
            // btnBrowse
            // 
            this.btnBrowse.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.btnBrowse.Location = new System.Drawing.Point( 421, 23 );
            this.btnBrowse.Name = "btnBrowse";
            this.btnBrowse.Size = new System.Drawing.Size( 40, 23 );
            this.btnBrowse.TabIndex = 1;
            this.btnBrowse.Text = "...";
            this.btnBrowse.UseVisualStyleBackColor = true;
            this.btnBrowse.Click += new System.EventHandler( this.btnBrowse_Click );
            // 
            // txtFileLocation
            // 
            this.txtFileLocation.Anchor = ((System.Windows.Forms.AnchorStyles)((( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left )
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.txtFileLocation.Location = new System.Drawing.Point( 15, 25 );
            this.txtFileLocation.Name = "txtFileLocation";
            this.txtFileLocation.ReadOnly = true;
            this.txtFileLocation.Size = new System.Drawing.Size( 400, 20 );
            this.txtFileLocation.TabIndex = 0;
            // 
            // gbFormating
            // 
            this.gbFormating.Anchor = ((System.Windows.Forms.AnchorStyles)((( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left )
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.gbFormating.Controls.Add( this.lblSelFormatting );
            this.gbFormating.Controls.Add( this.lblPreview );
            this.gbFormating.Controls.Add( this.lstvPreview );
            this.gbFormating.Controls.Add( this.lblElevation );
            this.gbFormating.Controls.Add( this.cboElevation );
            this.gbFormating.Controls.Add( this.cboFormat );
            this.gbFormating.Location = new System.Drawing.Point( 14, 78 );
            this.gbFormating.Name = "gbFormating";
            this.gbFormating.Size = new System.Drawing.Size( 473, 202 );
            this.gbFormating.TabIndex = 25;
            this.gbFormating.TabStop = false;
            // 
            // lblSelFormatting
            // 
            this.lblSelFormatting.AutoSize = true;
            this.lblSelFormatting.Location = new System.Drawing.Point( 12, 17 );
            this.lblSelFormatting.Name = "lblSelFormatting";
            this.lblSelFormatting.Size = new System.Drawing.Size( 0, 13 );
            this.lblSelFormatting.TabIndex = 7;
            // 
            // lblPreview
            // 
            this.lblPreview.AutoSize = true;
            this.lblPreview.Location = new System.Drawing.Point( 12, 60 );
            this.lblPreview.Name = "lblPreview";
            this.lblPreview.Size = new System.Drawing.Size( 0, 13 );
            this.lblPreview.TabIndex = 6;
            // 
            // lstvPreview
            // 
            this.lstvPreview.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.lstvPreview.GridLines = true;
            this.lstvPreview.Location = new System.Drawing.Point( 15, 77 );
            this.lstvPreview.Name = "lstvPreview";
            this.lstvPreview.Size = new System.Drawing.Size( 446, 115 );
            this.lstvPreview.TabIndex = 3;
            this.lstvPreview.UseCompatibleStateImageBehavior = false;
            this.lstvPreview.View = System.Windows.Forms.View.Details;
            // 
            // lblElevation
            // 
            this.lblElevation.Anchor = ((System.Windows.Forms.AnchorStyles)(( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right )));
            this.lblElevation.AutoSize = true;
            this.lblElevation.Location = new System.Drawing.Point( 269, 17 );
            this.lblElevation.Name = "lblElevation";
            this.lblElevation.Size = new System.Drawing.Size( 0, 13 );
            this.lblElevation.TabIndex = 2;
            // 
            // cboFormat
            // 
            this.cboFormat.Anchor = ((System.Windows.Forms.AnchorStyles)((( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left )
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.cboFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboFormat.FormattingEnabled = true;
            this.cboFormat.Location = new System.Drawing.Point( 15, 35 );
            this.cboFormat.Name = "cboFormat";
            this.cboFormat.Size = new System.Drawing.Size( 234, 21 );
            this.cboFormat.Sorted = true;
            this.cboFormat.TabIndex = 0;
            this.cboFormat.SelectedIndexChanged += new System.EventHandler( this.cboFormat_SelectedIndexChanged );
            // 
            // gbFileLocation
            // 
            this.gbFileLocation.Anchor = ((System.Windows.Forms.AnchorStyles)((( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left )
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.gbFileLocation.Controls.Add( this.btnBrowse );
            this.gbFileLocation.Controls.Add( this.txtFileLocation );
            this.gbFileLocation.Location = new System.Drawing.Point( 14, 10 );
            this.gbFileLocation.Name = "gbFileLocation";
            this.gbFileLocation.Size = new System.Drawing.Size( 473, 61 );
            this.gbFileLocation.TabIndex = 24;
            this.gbFileLocation.TabStop = false;
            // 
            // btnOk
            // 
            this.btnOk.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOk.Enabled = false;
            this.btnOk.Location = new System.Drawing.Point( 163, 584 );
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size( 100, 25 );
            this.btnOk.TabIndex = 21;
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler( this.btnOk_Click );
            // 
            // lblDescription
            // 
            this.lblDescription.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.lblDescription.Location = new System.Drawing.Point( 234, 16 );
            this.lblDescription.Name = "lblDescription";
            this.lblDescription.Size = new System.Drawing.Size( 227, 64 );
            this.lblDescription.TabIndex = 5;
            this.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblCode
            // 
            this.lblCode.AutoSize = true;
            this.lblCode.Location = new System.Drawing.Point( 12, 20 );
            this.lblCode.Name = "lblCode";
            this.lblCode.Size = new System.Drawing.Size( 0, 13 );
            this.lblCode.TabIndex = 4;
            // 
            // btnEditCoordSys
            // 
            this.btnEditCoordSys.Image = Properties.Resources.CoordSys;
            this.btnEditCoordSys.Location = new System.Drawing.Point( 198, 40 );
            this.btnEditCoordSys.Name = "btnEditCoordSys";
            this.btnEditCoordSys.Size = new System.Drawing.Size( 30, 23 );
            this.btnEditCoordSys.TabIndex = 0;
            this.btnEditCoordSys.UseVisualStyleBackColor = true;
            this.btnEditCoordSys.Click += new System.EventHandler( this.btnEditCoordSys_Click );
            // 
            // gbCoordSys
            // 
            this.gbCoordSys.Anchor = ((System.Windows.Forms.AnchorStyles)((( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left )
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.gbCoordSys.Controls.Add( this.cboCoordSys );
            this.gbCoordSys.Controls.Add( this.lblDescription );
            this.gbCoordSys.Controls.Add( this.lblCode );
            this.gbCoordSys.Controls.Add( this.btnEditCoordSys );
            this.gbCoordSys.Location = new System.Drawing.Point( 14, 286 );
            this.gbCoordSys.Name = "gbCoordSys";
            this.gbCoordSys.Size = new System.Drawing.Size( 473, 90 );
            this.gbCoordSys.TabIndex = 20;
            this.gbCoordSys.TabStop = false;
            // 
            // cboCoordSys
            // 
            this.cboCoordSys.FormattingEnabled = true;
            this.cboCoordSys.Location = new System.Drawing.Point( 15, 40 );
            this.cboCoordSys.Name = "cboCoordSys";
            this.cboCoordSys.Size = new System.Drawing.Size( 179, 21 );
            this.cboCoordSys.TabIndex = 6;
            this.cboCoordSys.SelectedIndexChanged += new System.EventHandler( this.cboCoordSys_SelectedIndexChanged );
            this.cboCoordSys.Leave += new System.EventHandler( this.cboCoordSys_Leave );
            this.cboCoordSys.TextUpdate += new System.EventHandler( this.cboCoordSys_TextUpdate );
            this.cboCoordSys.KeyPress += new System.Windows.Forms.KeyPressEventHandler( this.cboCoordSys_KeyPress );
            // 
            // gbCreateBlock
            // 
            this.gbCreateBlock.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.gbCreateBlock.Controls.Add( this.cboBlockName );
            this.gbCreateBlock.Controls.Add( this.lblBlockName );
            this.gbCreateBlock.Controls.Add( this.lstvMapping );
            this.gbCreateBlock.Location = new System.Drawing.Point( 14, 382 );
            this.gbCreateBlock.Name = "gbCreateBlock";
            this.gbCreateBlock.Size = new System.Drawing.Size( 473, 193 );
            this.gbCreateBlock.TabIndex = 26;
            this.gbCreateBlock.TabStop = false;
            // 
            // cboBlockName
            // 
            this.cboBlockName.Anchor = ((System.Windows.Forms.AnchorStyles)((( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left )
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.cboBlockName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboBlockName.FormattingEnabled = true;
            this.cboBlockName.Location = new System.Drawing.Point( 15, 36 );
            this.cboBlockName.Name = "cboBlockName";
            this.cboBlockName.Size = new System.Drawing.Size( 179, 21 );
            this.cboBlockName.TabIndex = 4;
            this.cboBlockName.SelectedIndexChanged += new System.EventHandler( this.cboBlockName_SelectedIndexChanged );
            // 
            // lblBlockName
            // 
            this.lblBlockName.AutoSize = true;
            this.lblBlockName.Location = new System.Drawing.Point( 12, 19 );
            this.lblBlockName.Name = "lblBlockName";
            this.lblBlockName.Size = new System.Drawing.Size( 0, 13 );
            this.lblBlockName.TabIndex = 3;
            // 
            // lstvMapping
            // 
            this.lstvMapping.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.lstvMapping.Columns.AddRange( new System.Windows.Forms.ColumnHeader[] {
            this.chlstTagName,
            this.chlstValue} );
            this.lstvMapping.FullRowSelect = true;
            this.lstvMapping.HideSelection = false;
            this.lstvMapping.Location = new System.Drawing.Point( 15, 63 );
            this.lstvMapping.MultiSelect = false;
            this.lstvMapping.Name = "lstvMapping";
            this.lstvMapping.Size = new System.Drawing.Size( 446, 124 );
            this.lstvMapping.TabIndex = 0;
            this.lstvMapping.UseCompatibleStateImageBehavior = false;
            this.lstvMapping.View = System.Windows.Forms.View.Details;
            this.lstvMapping.RequestComboValues += new Autodesk.Gis.Map.AsciiImport.Controls.CustomComboListView.RequestComboValuesEventHandler( this.lstvMapping_RequestComboValues );
            this.lstvMapping.ItemTextChanged += new Autodesk.Gis.Map.AsciiImport.Controls.CustomComboListView.ItemTextChangedEventHandler( this.lstvMapping_ItemTextChanged );
            // 
            // chlstTagName
            // 
            this.chlstTagName.Text = "";
            this.chlstTagName.Width = 215;
            // 
            // chlstValue
            // 
            this.chlstValue.Text = "";
            this.chlstValue.Width = 219;
            // 
            // AsciiImportUI
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF( 6F, 13F );
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size( 500, 614 );
            this.Controls.Add( this.gbCreateBlock );
            this.Controls.Add( this.btnCancel );
            this.Controls.Add( this.btnHelp );
            this.Controls.Add( this.gbFormating );
            this.Controls.Add( this.gbFileLocation );
            this.Controls.Add( this.btnOk );
            this.Controls.Add( this.gbCoordSys );
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size( 500, 648 );
            this.Name = "AsciiImportUI";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Load += new System.EventHandler( this.AsciiImportUI_Load );
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler( this.AsciiImportUI_FormClosing );
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler( this.AsciiImportUI_HelpRequested );
            this.gbFormating.ResumeLayout( false );
            this.gbFormating.PerformLayout();
            this.gbFileLocation.ResumeLayout( false );
            this.gbFileLocation.PerformLayout();
            this.gbCoordSys.ResumeLayout( false );
            this.gbCoordSys.PerformLayout();
            this.gbCreateBlock.ResumeLayout( false );
            this.gbCreateBlock.PerformLayout();
            this.ResumeLayout( false );

        }
        #endregion

        #region Class Memeber Declarations
        /// <summary>
        /// Stays empty until btnOk_Click gets through every check, so callers see a name only after
        /// a successful OK.
        /// </summary>
        string coordSysName = String.Empty;
        /// <summary>
        /// Holds the WKT returned for the chosen name; btnOk_Click treats null or empty as an
        /// unsupported coordinate system.
        /// </summary>
        string coordSysWkt = String.Empty;
        /// <summary>
        /// Read from the setup key in FillCombos and replaced only on a successful OK. FormClosing
        /// writes it back whenever it is non-empty.
        /// </summary>
        string coordSysNameLastUsed = String.Empty;
        /// <summary>
        /// Target of the transform built in btnOk_Click; when null the source system is used as its
        /// own target.
        /// </summary>
        OSGeo.MapGuide.MgCoordinateSystem dbMgCoordSys;
        ImportAsciiFormat selectedFormat;
        string fileName;
        AsciiImportProcessor importer;
        /// <summary>
        /// Maps each listed block name to a Hashtable used as a set. Its keys are "X", "Y" and the
        /// block's attribute tags, and every value is null.
        /// </summary>
        System.Collections.Hashtable blockDefinitions = new System.Collections.Hashtable();
        Autodesk.Internal.Windows.ControlToolTip ttCache;

        #endregion
        #endregion
        
        #region Constructor
        /// <summary>
        /// The order of steps matters. ttCache must exist before InitializeUiStrings assigns a
        /// tooltip, and txtFileLocation must hold the path before FillCombos runs. Setting
        /// cboFormat.SelectedIndex inside FillCombos raises cboFormat_SelectedIndexChanged and
        /// builds a preview before any block is known. The explicit RefreshListViewGrid afterwards
        /// rebuilds it once blockDefinitions and cboBlockName are filled, so the mapping gets its
        /// default tags.
        /// </summary>
        public AsciiImportUI(string fileName, AsciiImportProcessor importer , OSGeo.MapGuide.MgCoordinateSystem dbMgCoordSys)
        {
            this.ttCache = new Autodesk.Internal.Windows.ControlToolTip();

            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            InitializeUiStrings();

            this.fileName = fileName;
            this.dbMgCoordSys = dbMgCoordSys;
            this.txtFileLocation.Text = this.fileName;
            this.importer = importer;

            FillCombos();
            RefreshListViewGrid();
        }
        #endregion

        #region Initialization Routines
        /// <summary>
        /// Also gives the mapping column headers their text, replacing the empty designer values.
        /// When a label is assigned twice, the later assignment is the one shown.
        /// </summary>
        private void InitializeUiStrings()
        {
            this.btnHelp.Text = LocalizedStrings.GetString( "btnHelpTxt" );
            this.btnCancel.Text = LocalizedStrings.GetString( "btnCancelTxt" );
            this.btnOk.Text = LocalizedStrings.GetString( "btnOkTxt" );
            this.Text = LocalizedStrings.GetString( "titleTxtIAF" );
            this.gbFileLocation.Text = LocalizedStrings.GetString( "gbFilePathTxtIAF" );
            this.gbCoordSys.Text = LocalizedStrings.GetString( "gbCoordSysTxtIAF" );
            this.lblElevation.Text = LocalizedStrings.GetString( "lblElevationTxtIAF" );
            this.gbFormating.Text = LocalizedStrings.GetString( "gbFormatingTxtIAF" );
            this.lblCode.Text = LocalizedStrings.GetString( "lblCodeTxtCS" );
            this.lblDescription.Text = LocalizedStrings.GetString( "lblDescriptionTxtCS" );
            this.lblBlockName.Text = LocalizedStrings.GetString( "lblBlockNameTxt" );
            this.gbCreateBlock.Text = LocalizedStrings.GetString( "gbCreateBlockTxt" );
            this.chlstTagName.Text = LocalizedStrings.GetString( "chlstTagNameTxt" );
            this.chlstValue.Text = LocalizedStrings.GetString( "chlstValueTxt" );
            this.ttCache.SetToolTip( this.btnEditCoordSys, LocalizedStrings.GetString( "ttASCIIImportChooseCoordSystemButton" ) );
            this.lblSelFormatting.Text = LocalizedStrings.GetString( "lblSelFormattingTxt" );
            this.lblPreview.Text = LocalizedStrings.GetString( "lblPreviewTxt" );
            this.lblElevation.Text = LocalizedStrings.GetString( "lblElevationTxt" );
        }
        #endregion

        #region Public Interface
        /// <summary>
        /// Starts as the constructor argument and is replaced by the text box path on a successful
        /// OK, which may differ after Browse.
        /// </summary>
        public string FileName
        {
            get { return fileName; }
        }
        
        public string CoordSysName
        {
            get { return coordSysName; }
        }
        
        /// <summary>
        /// Assigned in btnOk_Click before validation, so it can be non-null even when the dialog
        /// did not close with OK.
        /// </summary>
        public ImportAsciiFormat SelectedFormat
        {
            get { return selectedFormat; }
        }
        #endregion

        #region Event Handling Routines
        /// <summary>
        /// Adds "Map_Survey_Point" to the drawing when it is missing, and does nothing to an
        /// existing block of that name. Any exception is swallowed; the transaction is then
        /// disposed without Commit, so nothing is added.
        /// </summary>
        private void DefineDefaultBlock()
        {
            try
            {
                Database db = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;

                using ( Transaction tr = db.TransactionManager.StartTransaction() )
                {
                    BlockTable blockTable = (BlockTable)tr.GetObject( db.BlockTableId, OpenMode.ForWrite );

                    //Check whether the "Map_Survey_Point" block exists.
                    if ( !blockTable.Has( defaultBlockName ) )
                    {
                        BlockTableRecord blockDef = new BlockTableRecord();
                        blockDef.Name = defaultBlockName;

                        //add the block to the  table
                        blockTable.Add( blockDef );
                        tr.AddNewlyCreatedDBObject( blockDef, true );

                        //Append objects to the block, set the properties
                        blockDef = (BlockTableRecord)tr.GetObject( blockTable[defaultBlockName], OpenMode.ForWrite );

                        // The two lines must be appended before the attribute definitions.
                        // FillCombos lists a block only if its first entity is a point or a line,
                        // and it reads attribute tags only after that entity. Each line is 0.12
                        // long, so together they draw a cross centred on the insertion point.
                        Line blockLine = new Line( new Point3d( 0, -0.06, 0 ), new Point3d( 0, 0.06, 0 ) );
                        blockDef.AppendEntity( blockLine );
                        tr.AddNewlyCreatedDBObject( blockLine, true );

                        blockLine = new Line( new Point3d( -0.06, 0, 0 ), new Point3d( 0.06, 0, 0 ) );
                        blockDef.AppendEntity( blockLine );
                        tr.AddNewlyCreatedDBObject( blockLine, true );

                        TextStyleTable textTable = (TextStyleTable)tr.GetObject( db.TextStyleTableId, OpenMode.ForRead );
                        // Each attribute definition uses the "Standard" text style and height
                        // 0.02, offset 0.02 in X. PTNUM, ELEV and DESC are stacked at Y 0.01, 0.04
                        // and 0.07. These are the three tags UpdateMappingList maps automatically.
                        AttributeDefinition attr = new AttributeDefinition( new Point3d( 0.02, 0.01, 0 ),
                            string.Empty, "PTNUM", LocalizedStrings.GetString( "DescPTNUM" ), textTable["Standard"] );
                        attr.Height = 0.02;
                        attr.Color = Autodesk.AutoCAD.Colors.Color.FromRgb( 255, 255, 0 );
                        blockDef.AppendEntity( attr );
                        tr.AddNewlyCreatedDBObject( attr, true );

                        attr = new AttributeDefinition( new Point3d( 0.02, 0.04, 0 ),
                            string.Empty, "ELEV", LocalizedStrings.GetString( "DescELEV" ), textTable["Standard"] );
                        attr.Height = 0.02;
                        attr.Color = Autodesk.AutoCAD.Colors.Color.FromRgb( 0, 255, 0 );
                        blockDef.AppendEntity( attr );
                        tr.AddNewlyCreatedDBObject( attr, true );

                        attr = new AttributeDefinition( new Point3d( 0.02, 0.07, 0 ),
                            string.Empty, "DESC", LocalizedStrings.GetString( "DescDESC" ), textTable["Standard"] );
                        attr.Height = 0.02;
                        attr.Color = Autodesk.AutoCAD.Colors.Color.FromRgb( 255, 0, 0 );
                        blockDef.AppendEntity( attr );
                        tr.AddNewlyCreatedDBObject( attr, true );
                    }

                    // Commits even when the block already existed; in that case it only ends the
                    // transaction.
                    tr.Commit();
                }
            }
            catch ( System.Exception )
            {
            }
        }

        private void FillCombos()
        {
            this.cboElevation.Items.Clear();
            this.cboFormat.Items.Clear();
            this.cboBlockName.Items.Clear();

            // The order of these four entries is the index order that SelectionToLinearType
            // decodes: 0 meters, 1 US survey foot, 2 international foot, 3 chain.
            this.cboElevation.Items.Add( LocalizedStrings.GetString( "txtElevMeters" ) );
            this.cboElevation.Items.Add( LocalizedStrings.GetString( "txtElevUSFoot" ) );
            this.cboElevation.Items.Add( LocalizedStrings.GetString( "txtElevFoot" ) );
            this.cboElevation.Items.Add( LocalizedStrings.GetString( "txtElevChain" ) );
            if ( this.cboElevation.Items.Count > 0 )
            {
                this.cboElevation.SelectedIndex = 0;
            }

            foreach ( ImportAsciiFormat format in AsciiImportProcessor.Formats )
            {
                this.cboFormat.Items.Add( format );
            }
            // Needs at least one format, otherwise setting the index throws out of the
            // constructor. Because cboFormat is sorted, index 0 is the alphabetically first
            // format, not the first one in AsciiImportProcessor.Formats.
            this.cboFormat.SelectedIndex = 0;

            // Runs before the scan below so the default block is always a candidate for the list.
            this.DefineDefaultBlock();

            try
            {
                Database db = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database;
                using ( Transaction tr = db.TransactionManager.StartTransaction() )
                {
                    BlockTable blockTable = (BlockTable)tr.GetObject( db.BlockTableId, OpenMode.ForRead );

                    foreach ( ObjectId id in blockTable )
                    {
                        BlockTableRecord block = db.TransactionManager.GetObject( id, OpenMode.ForRead ) as BlockTableRecord;
                        // Model space and paper space records are skipped, so only ordinary block
                        // definitions can be chosen.
                        if ( block.IsLayout )
                        {
                            continue;
                        }
                        // Stays null until the block's first point or line is seen. That null
                        // state is how the loop tells whether the block qualifies.
                        System.Collections.Hashtable attrs = null;
                        foreach ( ObjectId entId in block )
                        {
                            Entity ent = tr.GetObject( entId, OpenMode.ForRead ) as Entity;
                            if ( ent != null )
                            {
                                // Example with Map_Survey_Point (line, line, PTNUM, ELEV, DESC):
                                // the first line creates the set {X, Y} and lists the block. The
                                // three attribute definitions then add their tags. A block whose
                                // first entity is a circle or an attribute definition hits the
                                // break and is never listed.
                                if ( !( ent is DBPoint ) && !( ent is Line ) )
                                {
                                    if ( attrs != null )
                                    {
                                        AttributeDefinition attrDef = ent as AttributeDefinition;
                                        if ( attrDef != null )
                                        {
                                            attrs[attrDef.Tag] = null;
                                        }
                                    }
                                    else
                                    {
                                        break;
                                    }
                                }
                                else
                                {
                                    if ( attrs == null )
                                    {
                                        attrs = new System.Collections.Hashtable();
                                        // X and Y are in every listed block's set. They are always
                                        // mapped by btnOk_Click and are filtered out of the
                                        // choices in lstvMapping_RequestComboValues.
                                        attrs["X"] = null;
                                        attrs["Y"] = null;

                                        blockDefinitions[block.Name] = attrs;

                                        this.cboBlockName.Items.Add( block.Name );
                                        if ( block.Name == defaultBlockName )
                                        {
                                            this.cboBlockName.SelectedIndex = this.cboBlockName.Items.Count - 1;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }

                // Falls back to the first listed block when the default block did not qualify or
                // could not be created.
                if ( this.cboBlockName.Items.Count > 0 && this.cboBlockName.SelectedIndex == -1 )
                {
                    this.cboBlockName.SelectedIndex = 0;
                }
            }
            catch ( System.Exception )
            {
            }

            // The last used system is added first and the drawing's current system second. Index 0
            // therefore prefers the last used one when both exist.
            coordSysNameLastUsed = AcMapSharedUtils.GetSetupKey( "Survey", "last_used_coord_sys" );
            if ( !string.IsNullOrEmpty( coordSysNameLastUsed ) )
            {
                this.cboCoordSys.Items.Add( new CoordinateSystemComboboxItem( coordSysNameLastUsed, CoordinateSystemType.LastUsed ) );
            }

            string[] cs = DataConnectUtils.GetMapCurrentCoordinateSystem();
            if ( cs != null && cs.Length > 0 && !string.IsNullOrEmpty( cs[0] ) )
            {
                this.cboCoordSys.Items.Add( new CoordinateSystemComboboxItem( cs[0], CoordinateSystemType.DWG ) );
            }

            if ( this.cboCoordSys.Items.Count > 0 )
            {
                this.cboCoordSys.SelectedIndex = 0;
            }

            // Shows the description for whichever entry was selected, or just the label prefix
            // when the list is empty.
            FillDescription();
        }

        /// <summary>
        /// Turns a cboElevation index into the Z unit for the converter. Index 0 and any other
        /// value, including -1 for no selection, give meters.
        /// </summary>
        private LinearType SelectionToLinearType( int idx )
        {
            switch ( idx )
            {
                case 1:
                    return LinearType.USSurveyFoot;
                case 2:
                    return LinearType.International_Foot_ft;
                case 3:
                    return LinearType.Chain;
                default:
                    return LinearType.Meter;
            }
        }

        /// <summary>
        /// Validates the choices, configures the importer, and closes with OK only when every step
        /// succeeds. Each failure path ends the progress indicator, shows an error, focuses the
        /// control to correct and disables OK. The edit handlers turn OK back on after the next
        /// change.
        /// </summary>
        private void btnOk_Click( object sender, EventArgs e )
        {
            string name = "";
            // A null SelectedItem means the user typed a name or picked one through
            // btnEditCoordSys_Click, so the combo text is used instead.
            CoordinateSystemComboboxItem item = (CoordinateSystemComboboxItem)this.cboCoordSys.SelectedItem;
            if ( item != null )
            {
                name = item.Name;
            }
            else
            {
                name = this.cboCoordSys.Text;
            }

            ProgressIndicator progress = new ProgressIndicator();
            progress.Start( LocalizedStrings.GetString( "SetupCoordSysTitle" ), LocalizedStrings.GetString( "SetupCoordSysMessage" ), 0 );

            try
            {
                // An exception is treated the same as an empty result: the name is reported as an
                // invalid coordinate system.
                coordSysWkt = CoordSysUtils.CheckForSupportedWktBasedCoordsys( name );
            }
            catch ( System.Exception )
            {
                coordSysWkt = String.Empty;
            }

            selectedFormat = (ImportAsciiFormat)this.cboFormat.SelectedItem;

            // The checks run in a fixed order: a supported coordinate system first, then a
            // selected format, then at least one preview row.
            if ( ( coordSysWkt == null ) || ( coordSysWkt.Length == 0 ) )
            {
                progress.End();
                progress = null;
                MessageBox.Show( this, LocalizedStrings.GetString( "ExcInvalidCoordSys" ), LocalizedStrings.GetString( "ErrorTitle" ), MessageBoxButtons.OK, MessageBoxIcon.Stop );
                this.ActiveControl = this.cboCoordSys;
                this.btnOk.Enabled = false;
            }
            else if ( null == selectedFormat )
            {
                progress.End();
                progress = null;
                MessageBox.Show( this, LocalizedStrings.GetString( "ExcInvalidSelFormat" ), LocalizedStrings.GetString( "ErrorTitle" ), MessageBoxButtons.OK, MessageBoxIcon.Stop );
                this.ActiveControl = this.cboFormat;
                this.btnOk.Enabled = false;
            }
            else if ( this.lstvPreview.Items.Count == 0 )
            {
                progress.End();
                progress = null;
                MessageBox.Show( this, LocalizedStrings.GetString( "ExcInvalidSelOptions" ), LocalizedStrings.GetString( "ErrorTitle" ), MessageBoxButtons.OK, MessageBoxIcon.Stop );
                this.ActiveControl = this.cboFormat;
                this.btnOk.Enabled = false;
            }
            else
            {
                fileName = txtFileLocation.Text;
                coordSysName = name;

                try
                {
                    // MapGuide->Mentor Coordinate Code Conversion
                    MgCoordinateSystem Src = ImportCoordSysUtils.CsCodeToMentorCode( coordSysName.Trim(), coordSysWkt.Trim() );
                    // When the drawing has no coordinate system, the transform goes from the
                    // source to itself, so points keep their source coordinates.
                    MgCoordinateSystemTransform transform = ImportCoordSysUtils.CoordinateSystemFactory.GetTransform( Src, dbMgCoordSys != null ? dbMgCoordSys : Src );

                    CoordUnitsConverter converter = new CoordUnitsConverter( transform );
                    converter.ImportZElevation = SelectionToLinearType( cboElevation.SelectedIndex );
                    this.importer.Converter = converter;
                    // The block units follow the unit code of the transform target, which is the
                    // drawing's system when one exists.
                    this.importer.BlockUnits = ConvertCSUnitsToBlockUnits( transform.GetTarget().GetUnitCode() );

                    this.importer.BlockName = this.cboBlockName.Text;
                    // The mappings are rebuilt from scratch each time. X and Y are fixed, and each
                    // mapping row with a non-empty tag adds tag to PropertyIdType. For example, a
                    // row with Tag Elevation and text "ELEV" adds Mappings["ELEV"] = Elevation,
                    // while rows left blank are skipped.
                    this.importer.Mappings.Clear();
                    this.importer.Mappings["X"] = PropertyIdType.XCoord;
                    this.importer.Mappings["Y"] = PropertyIdType.YCoord;
                    foreach ( ListViewItem item2 in this.lstvMapping.Items )
                    {
                        if ( item2.Text.Length > 0 )
                        {
                            this.importer.Mappings[item2.Text] = item2.Tag;
                        }
                    }
                    this.importer.IsDefaultBlock = ( this.importer.BlockName == defaultBlockName );
                }
                catch ( System.Exception ex )
                {
                    progress.End();
                    progress = null;
                    this.btnOk.Enabled = false;
                    this.ActiveControl = this.cboCoordSys;
                    MessageBox.Show( this, ex.Message, LocalizedStrings.GetString( "ErrorTitle" ), MessageBoxButtons.OK, MessageBoxIcon.Stop );
                    return;
                }

                // Updated only after configuration succeeded; FormClosing persists it.
                coordSysNameLastUsed = name;

                progress.End();
                progress = null;
                this.DialogResult = System.Windows.Forms.DialogResult.OK;
                this.Close();
            }
        }


        /// <summary>
        /// Translates the target coordinate system's unit code into drawing units for the inserted
        /// blocks. Each listed code returns the unit in its case, and every other code returns
        /// meters.
        /// </summary>
        private UnitsValue ConvertCSUnitsToBlockUnits( int unitsCode )
        {
            UnitsValue rc = UnitsValue.Meters;

            switch ( unitsCode )
            {
                case 2:
                case 4:
                case 5:
                case 37:
                case 39:
                case 40:
                case 43:
                case 44:
                case 45:
                case 46:
                    rc = UnitsValue.Feet;
                    break;
                case 3:
                case 6:
                    rc = UnitsValue.Inches;
                    break;
                case 7:
                    rc = UnitsValue.Centimeters;
                    break;
                case 8:
                    rc = UnitsValue.Kilometers;
                    break;
                case 11:
                case 13:
                    rc = UnitsValue.Miles;
                    break;
                case 19:
                    rc = UnitsValue.Millimeters;
                    break;
                default:
                    rc = UnitsValue.Meters;
                    break;
            }

            return rc;
        }
        
        /// <summary>
        /// Opens the coordinate system picker seeded with the current name. The picker returns the
        /// code in cs[0] and the description in cs[1].
        /// </summary>
        private void btnEditCoordSys_Click( object sender, EventArgs e )
        {
            string[] cs = null;

            CoordinateSystemComboboxItem item = (CoordinateSystemComboboxItem)this.cboCoordSys.SelectedItem;
            if ( item != null )
            {
               cs = CoordSysUtils.ShowCsCoordSystemDialog( this.Handle, null, null, item.Name );
            }
            else
            {
               cs = CoordSysUtils.ShowCsCoordSystemDialog( this.Handle, null, null, this.cboCoordSys.Text );
            }

            if ( cs != null && cs.Length > 0 )
            {
                // Clearing the selection first makes SelectedItem null, so btnOk_Click and
                // FillDescription read the picked code from Text. The description is then set
                // directly from cs[1].
                this.cboCoordSys.SelectedIndex = -1;
                this.cboCoordSys.Text = cs[0];
                this.lblDescription.Text = LocalizedStrings.GetString( "lblDescriptionTxtCS" ) + cs[1];
                this.btnOk.Enabled = ( this.cboCoordSys.Text.Length > 0 && this.txtFileLocation.Text.Length > 0 && this.lstvPreview.Items.Count > 0 );
            }
        }

        /// <summary>
        /// Rebuilds the description label from the selected item's name or the typed text. Any
        /// lookup failure leaves only the label prefix.
        /// </summary>
        private void FillDescription()
        {
            try 
            {
                string name = "";
                CoordinateSystemComboboxItem item = (CoordinateSystemComboboxItem)this.cboCoordSys.SelectedItem;
                if ( item != null )
                {
                    name = item.Name;
                }
                else
                {
                    name = this.cboCoordSys.Text;
                }

                string desc = CoordSysUtils.GetDescriptionForCoordinateSystem( name );
                this.lblDescription.Text = LocalizedStrings.GetString( "lblDescriptionTxtCS" ) + desc;
            }
            catch ( System.Exception )
            {
                this.lblDescription.Text = LocalizedStrings.GetString( "lblDescriptionTxtCS" );
            }
        }

        /// <summary>
        /// While typing, the description is refreshed only on Enter or when focus leaves the combo.
        /// </summary>
        private void cboCoordSys_KeyPress( object sender, KeyPressEventArgs e )
        {
            if ( e.KeyChar == '\r' )
            {
                FillDescription();
            }
        }

        /// <summary>
        /// Typing clears the description until the name is confirmed. OK needs a non-empty
        /// coordinate system text, a file path and at least one preview row, and the same rule is
        /// repeated in every handler that enables it.
        /// </summary>
        private void cboCoordSys_TextUpdate( object sender, EventArgs e )
        {
            this.btnOk.Enabled = ( this.cboCoordSys.Text.Length > 0 && this.txtFileLocation.Text.Length > 0 && this.lstvPreview.Items.Count > 0 );
            this.lblDescription.Text = LocalizedStrings.GetString( "lblDescriptionTxtCS" );
        }
   
        private void AsciiImportUI_Load( object sender, EventArgs e )
        {
            // Restore the dialog size/location from the setup file
            string location = AcMapSharedUtils.GetSetupKey( "Survey", "bounds_asciiblocks_import" );
            // Uses the same setup key that AsciiImportUI_FormClosing writes, so the dialog reopens
            // at its last size and position.
            System.Drawing.Rectangle bounds = AcMapSharedUtils.FormBoundsFromText( location );
            AcMapSharedUtils.RestoreBounds( this, bounds );
        }

        private void AsciiImportUI_FormClosing( object sender, FormClosingEventArgs e )
        {
            // Save the latest size/location info to the setup file
            string location = AcMapSharedUtils.FormBoundsToText( this.Bounds );
            AcMapSharedUtils.SetSetupKey( "Survey", "bounds_asciiblocks_import", location );

            // Save the Last Used Coordinate System to the setup file
            if ( !String.IsNullOrEmpty( coordSysNameLastUsed ) )
            {
                AcMapSharedUtils.SetSetupKey( "Survey", "last_used_coord_sys", coordSysNameLastUsed );
            }
         }

        /// <summary>
        /// F1 and the Help button both open the same help topic.
        /// </summary>
        private void AsciiImportUI_HelpRequested( object sender, HelpEventArgs hlpevent )
        {
            ShowHelp();
        }

        private void btnHelp_Click( object sender, EventArgs e )
        {
            ShowHelp();
        }

        private void ShowHelp()
        {
            Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp( null, "survey_asciiblocks_import" );
        }

        /// <summary>
        /// The file must exist to be accepted. Cancelling leaves the path and the preview
        /// unchanged, and a new file rebuilds both the preview and the mapping.
        /// </summary>
        private void btnBrowse_Click( object sender, EventArgs e )
        {
            using ( OpenFileDetailDialog fileDlg = new OpenFileDetailDialog() )
            {
                fileDlg.Filter = LocalizedStrings.GetString( "AsciiFilter" );
                fileDlg.Title = LocalizedStrings.GetString( "ImportAsciiFile" );
                fileDlg.Icon = Icons.MapIcon;
                fileDlg.ShowReadOnly = false;
                fileDlg.CheckFileExists = true;
                fileDlg.CheckPathExists = true;
                fileDlg.AddExtension = true;
                fileDlg.RestoreDirectory = true;

                if ( DialogResult.OK == fileDlg.ShowDialog( this ) )
                {
                    txtFileLocation.Text = fileDlg.FileName;
                    RefreshListViewGrid();
                }
            }
        }

        private void cboFormat_SelectedIndexChanged( object sender, EventArgs e )
        {
            RefreshListViewGrid();
        }

        /// <summary>
        /// Shows three placeholder columns, each a third of the list width (446 / 3 = 148), when
        /// there is no usable file or format.
        /// </summary>
        private void FillLvGridDefaultColumns()
        {
            lstvPreview.Items.Clear();
            lstvPreview.Columns.Clear();

            int width = lstvPreview.Width / 3;
            ColumnHeader col = lstvPreview.Columns.Add( LocalizedStrings.GetString( "AscCustomProp0" ) );
            col.Width = width;
            col = lstvPreview.Columns.Add( LocalizedStrings.GetString( "AscCustomProp1" ) );
            col.Width = width;
            col = lstvPreview.Columns.Add( LocalizedStrings.GetString( "AscCustomProp2" ) );
            col.Width = width;
        }

        /// <summary>
        /// Rebuilds the preview grid and the mapping list from the current file and format. Missing
        /// or unreadable input, or any exception, leaves the placeholder columns, an empty mapping
        /// and OK disabled.
        /// </summary>
        private void RefreshListViewGrid()
        {
            lstvPreview.Items.Clear();
            lstvPreview.Columns.Clear();
            lstvMapping.Items.Clear();

            if ( this.txtFileLocation.Text.Length == 0 ||
                 ! File.Exists( this.txtFileLocation.Text ) )
            {
                this.btnOk.Enabled = false;
                FillLvGridDefaultColumns();
                return;
            }

            ImportAsciiFormat format = (ImportAsciiFormat)this.cboFormat.SelectedItem;
            if ( format == null )
            {
                this.btnOk.Enabled = false;
                FillLvGridDefaultColumns();
                return;
            }

            try
            {
                IPreviewDataReader reader = this.importer.ImportPreview( this.txtFileLocation.Text, format );
                if ( reader == null || reader.PropertyNames == null || reader.PropertyNames.Length == 0 )
                {
                    this.btnOk.Enabled = false;
                    FillLvGridDefaultColumns();
                    return;
                }

                System.Collections.ArrayList listViewItems = new System.Collections.ArrayList();

                // Columns share the width evenly minus 3 pixels. For example, with 4 properties
                // and a width of 446 each column gets 446 / 4 - 3 = 108.
                int width = this.lstvPreview.Width / reader.PropertyNames.Length - 3;
                foreach ( ColumnDescriptor property in reader.PropertyNames )
                {
                    ColumnHeader col = this.lstvPreview.Columns.Add( property.Name );
                    col.Width = width;
                    // X and Y are mapped automatically, so only the other properties get a mapping
                    // row. The row's Tag holds the PropertyIdType, the second column shows the
                    // property name, and the first column (the block tag) starts empty.
                    if ( property.Id != PropertyIdType.XCoord && property.Id != PropertyIdType.YCoord )
                    {
                        ListViewItem item = new ListViewItem( string.Empty );
                        item.Tag = property.Id;
                        item.SubItems.Add( property.Name );
                        listViewItems.Add( item );
                    }
                }

                listViewItems.Sort( new LvValuesComparer() );
                lstvMapping.Items.AddRange( listViewItems.ToArray( typeof( ListViewItem ) ) as ListViewItem[] );
                // Fills the empty tag column with the default attribute for each property of the
                // selected block.
                UpdateMappingList();

                int rows = 0;
                // The preview holds at most three data rows.
                while ( reader.ReadNext() && rows < 3 )
                {
                    if ( rows > 400 )
                        break;

                    ++rows;
                    object[] values = reader.GetRowValues();
                    if ( values != null && values.Length > 0 )
                    {
                        ListViewItem item = this.lstvPreview.Items.Add( values[0].ToString() );
                        for ( int i = 1 ; i < values.Length ; i++ )
                            item.SubItems.Add( values[i] != null ? values[i].ToString() : string.Empty );
                    }
                }

                this.btnOk.Enabled = 
                    ( this.cboCoordSys.Text.Length > 0 &&
                      this.txtFileLocation.Text.Length > 0 &&
                      this.lstvPreview.Items.Count > 0 );
            }
            catch ( System.Exception )
            {
                this.lstvPreview.Items.Clear();
                this.lstvPreview.Columns.Clear();
                this.lstvMapping.Items.Clear();
                FillLvGridDefaultColumns();
                this.btnOk.Enabled = false;
            }
        }

        /// <summary>
        /// A new block has a different attribute set, so the default tags are worked out again and
        /// any earlier manual choices are replaced.
        /// </summary>
        private void cboBlockName_SelectedIndexChanged( object sender, EventArgs e )
        {
            UpdateMappingList();
        }

        /// <summary>
        /// For each mapping row, picks the matching default tag when the selected block defines it.
        /// Elevation gets ELEV, PointNumber gets PTNUM and Description gets DESC, and every other
        /// property is left blank. A block missing from blockDefinitions gets an empty set, which
        /// blanks every row.
        /// </summary>
        private void UpdateMappingList()
        {
            if ( this.lstvMapping.Items.Count == 0 )
            {
                return;
            }

            System.Collections.Hashtable attribs = this.blockDefinitions[this.cboBlockName.Text] as System.Collections.Hashtable;
            if ( attribs == null )
            {
                attribs = new System.Collections.Hashtable();
            }

            foreach ( ListViewItem item in this.lstvMapping.Items )
            {
                PropertyIdType tag = (PropertyIdType)item.Tag;
                switch ( tag )
                {
                    case PropertyIdType.Elevation:
                        if ( attribs.ContainsKey( "ELEV" ) )
                        {
                            item.Text = "ELEV";
                        }
                        else
                        {
                            item.Text = string.Empty;
                        }
                        break;
                    case PropertyIdType.PointNumber:
                        if ( attribs.ContainsKey( "PTNUM" ) )
                        {
                            item.Text = "PTNUM";
                        }
                        else
                        {
                            item.Text = string.Empty;
                        }
                        break;
                    case PropertyIdType.Description:
                        if ( attribs.ContainsKey( "DESC" ) )
                        {
                            item.Text = "DESC";
                        }
                        else
                        {
                            item.Text = string.Empty;
                        }
                        break;
                    default:
                        item.Text = string.Empty;
                        break;
                }
            }
        }

        /// <summary>
        /// Supplies the drop-down choices for the row being edited. The choices are the block's
        /// tags without X and Y, minus the tags already used by any row. The empty string (to
        /// unmap) and the edited row's own tag are added back. Example: tags PTNUM, ELEV, DESC with
        /// rows "ELEV", "PTNUM" and "", editing the "" row, gives ["", "DESC"]. With no block
        /// definition, e.ComboValues is left unset.
        /// </summary>
        private void lstvMapping_RequestComboValues( object sender, RequestComboValuesEventArgs e )
        {
            System.Collections.Hashtable attribs = this.blockDefinitions[this.cboBlockName.Text] as System.Collections.Hashtable;
            if ( attribs == null )
            {
                return;
            }

            System.Collections.Hashtable comboValues = new System.Collections.Hashtable();
            foreach ( string key in attribs.Keys )
            {
                if ( key != "X" && key != "Y" )
                {
                    comboValues[key] = null;
                }
            }

            foreach ( ListViewItem item in this.lstvMapping.Items )
            {
                comboValues.Remove( item.Text );
            }
            comboValues[string.Empty] = null;
            comboValues[e.SelectedItem.Text] = null;
            
            string[] comboValuesArray = new string[comboValues.Count];
            comboValues.Keys.CopyTo( comboValuesArray, 0 );
            // Sorting keeps the list order stable, because Hashtable key order is not defined.
            Array.Sort( comboValuesArray );
            e.ComboValues = comboValuesArray;
        }

        /// <summary>
        /// Changing a tag does not affect whether OK is allowed; this only reapplies the shared
        /// enable rule.
        /// </summary>
        private void lstvMapping_ItemTextChanged( object sender, ItemTextChangedEventArgs e )
        {
            this.btnOk.Enabled =
                ( this.cboCoordSys.Text.Length > 0 &&
                  this.txtFileLocation.Text.Length > 0 &&
                  this.lstvPreview.Items.Count > 0 );
        }
        
        /// <summary>
        /// Shared by selection changes and leaving the combo, so a name typed without pressing
        /// Enter still gets its description and OK state.
        /// </summary>
        private void RefreshCoordSysChange()
        {
            FillDescription();
            this.btnOk.Enabled = ( this.cboCoordSys.Text.Length > 0 && this.txtFileLocation.Text.Length > 0 && this.lstvPreview.Items.Count > 0 );
        }
        
        private void cboCoordSys_SelectedIndexChanged( object sender, EventArgs e )
        {
            RefreshCoordSysChange();
        }

        private void cboCoordSys_Leave( object sender, EventArgs e )
        {
            RefreshCoordSysChange();
        }
        #endregion
    }
}
