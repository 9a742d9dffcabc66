namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    partial class FGDCSpatialDataOrganizationInfoPanel
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose( bool disposing )
        {
            if ( disposing && ( components != null ) )
            {
                components.Dispose( );
            }
            base.Dispose( disposing );
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent( )
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager( typeof( FGDCSpatialDataOrganizationInfoPanel ) );
            this.labelIndirectSpatialReference = new System.Windows.Forms.Label( );
            this.textBoxIndirectSpatialReference = new System.Windows.Forms.TextBox( );
            this.labelDirectSpatialReferenceMethod = new System.Windows.Forms.Label( );
            this.comboBoxDirectSpatialReferenceMethod = new System.Windows.Forms.ComboBox( );
            this.navigatorSDTSTerms = new Autodesk.Map.Metadata.Common.UI.PopupNavigator( );
            this.textBoxSDTSPointVectorCount = new System.Windows.Forms.TextBox( );
            this.comboBoxSDTSPointVectorType = new System.Windows.Forms.ComboBox( );
            this.labelSDTSPointVectorCount = new System.Windows.Forms.Label( );
            this.labelSDTSPointVectorType = new System.Windows.Forms.Label( );
            this.textBoxVPFTopologyLevel = new System.Windows.Forms.TextBox( );
            this.labelVPFTopologyLevel = new System.Windows.Forms.Label( );
            this.radioButtonVPFTerms = new System.Windows.Forms.RadioButton( );
            this.radioButtonSDTSTerms = new System.Windows.Forms.RadioButton( );
            this.navigatorVPFTerms = new Autodesk.Map.Metadata.Common.UI.PopupNavigator( );
            this.textBoxVPFPointVectorCount = new System.Windows.Forms.TextBox( );
            this.comboBoxVPFPointVectorType = new System.Windows.Forms.ComboBox( );
            this.labelVPFPointVectorCount = new System.Windows.Forms.Label( );
            this.labelVPFPointVectorType = new System.Windows.Forms.Label( );
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel( );
            this.textBoxVerticalCount = new System.Windows.Forms.TextBox( );
            this.labelRasterObjectType = new System.Windows.Forms.Label( );
            this.labelVerticalCount = new System.Windows.Forms.Label( );
            this.comboBoxRasterObjectType = new System.Windows.Forms.ComboBox( );
            this.labelRowCount = new System.Windows.Forms.Label( );
            this.textBoxColumnCount = new System.Windows.Forms.TextBox( );
            this.textBoxRowCount = new System.Windows.Forms.TextBox( );
            this.labelColumnCount = new System.Windows.Forms.Label( );
            this.tableLayoutPanel4 = new System.Windows.Forms.TableLayoutPanel( );
            this.labelSeperatorPrimaryContact = new System.Windows.Forms.Label( );
            this._vectorObjectPanel = new System.Windows.Forms.Panel( );
            this.panelSDTS = new System.Windows.Forms.Panel( );
            this.tableLayoutPanel5 = new System.Windows.Forms.TableLayoutPanel( );
            this.tableLayoutPanel6 = new System.Windows.Forms.TableLayoutPanel( );
            this.label2 = new System.Windows.Forms.Label( );
            this.panel2 = new System.Windows.Forms.Panel( );
            this.tableLayoutPanel9 = new System.Windows.Forms.TableLayoutPanel( );
            this.panelVPF = new System.Windows.Forms.Panel( );
            this.tableLayoutPanel7 = new System.Windows.Forms.TableLayoutPanel( );
            this.tableLayoutPanel8 = new System.Windows.Forms.TableLayoutPanel( );
            this.label7 = new System.Windows.Forms.Label( );
            this.panel3 = new System.Windows.Forms.Panel( );
            this.tableLayoutPanel10 = new System.Windows.Forms.TableLayoutPanel( );
            this.TopTableLayoutPanel = new System.Windows.Forms.TableLayoutPanel( );
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel( );
            this._dataObjectPanel = new System.Windows.Forms.Panel( );
            this._groupSpatialDataOrganization = new System.Windows.Forms.Panel( );
            this._etcContainer = new Autodesk.Map.Metadata.Common.UI.ExpandableTabControl( );
            this.groupBoxPointVectorInfo = new System.Windows.Forms.Panel( );
            this.splitContainer1 = new System.Windows.Forms.SplitContainer( );
            this.tableLayoutPanel3 = new System.Windows.Forms.TableLayoutPanel( );
            this.label1 = new System.Windows.Forms.Label( );
            this.label4 = new System.Windows.Forms.Label( );
            this.groupBoxRasterInfo = new System.Windows.Forms.Panel( );
            this.splitContainer2 = new System.Windows.Forms.SplitContainer( );
            this.tableLayoutPanel11 = new System.Windows.Forms.TableLayoutPanel( );
            this.label5 = new System.Windows.Forms.Label( );
            this.label6 = new System.Windows.Forms.Label( );
            this.tableLayoutPanel1.SuspendLayout( );
            this.tableLayoutPanel4.SuspendLayout( );
            this.panelSDTS.SuspendLayout( );
            this.tableLayoutPanel5.SuspendLayout( );
            this.tableLayoutPanel6.SuspendLayout( );
            this.tableLayoutPanel9.SuspendLayout( );
            this.panelVPF.SuspendLayout( );
            this.tableLayoutPanel7.SuspendLayout( );
            this.tableLayoutPanel8.SuspendLayout( );
            this.tableLayoutPanel10.SuspendLayout( );
            this.TopTableLayoutPanel.SuspendLayout( );
            this.tableLayoutPanel2.SuspendLayout( );
            this._groupSpatialDataOrganization.SuspendLayout( );
            this.groupBoxPointVectorInfo.SuspendLayout( );
            this.splitContainer1.Panel1.SuspendLayout( );
            this.splitContainer1.Panel2.SuspendLayout( );
            this.splitContainer1.SuspendLayout( );
            this.tableLayoutPanel3.SuspendLayout( );
            this.groupBoxRasterInfo.SuspendLayout( );
            this.splitContainer2.Panel1.SuspendLayout( );
            this.splitContainer2.Panel2.SuspendLayout( );
            this.splitContainer2.SuspendLayout( );
            this.tableLayoutPanel11.SuspendLayout( );
            this.SuspendLayout( );
            // 
            // labelIndirectSpatialReference
            // 
            resources.ApplyResources( this.labelIndirectSpatialReference, "labelIndirectSpatialReference" );
            this.labelIndirectSpatialReference.Name = "labelIndirectSpatialReference";
            // 
            // textBoxIndirectSpatialReference
            // 
            resources.ApplyResources( this.textBoxIndirectSpatialReference, "textBoxIndirectSpatialReference" );
            this.textBoxIndirectSpatialReference.Name = "textBoxIndirectSpatialReference";
            // 
            // labelDirectSpatialReferenceMethod
            // 
            resources.ApplyResources( this.labelDirectSpatialReferenceMethod, "labelDirectSpatialReferenceMethod" );
            this.labelDirectSpatialReferenceMethod.Name = "labelDirectSpatialReferenceMethod";
            // 
            // comboBoxDirectSpatialReferenceMethod
            // 
            resources.ApplyResources( this.comboBoxDirectSpatialReferenceMethod, "comboBoxDirectSpatialReferenceMethod" );
            this.comboBoxDirectSpatialReferenceMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxDirectSpatialReferenceMethod.FormattingEnabled = true;
            this.comboBoxDirectSpatialReferenceMethod.Name = "comboBoxDirectSpatialReferenceMethod";
            this.comboBoxDirectSpatialReferenceMethod.SelectedIndexChanged += new System.EventHandler( this.comboBoxDirectSpatialReferenceMethod_SelectedIndexChanged );
            // 
            // navigatorSDTSTerms
            // 
            this.navigatorSDTSTerms.BindingDataSource = null;
            this.navigatorSDTSTerms.DeleteEnabled = false;
            resources.ApplyResources( this.navigatorSDTSTerms, "navigatorSDTSTerms" );
            this.navigatorSDTSTerms.Name = "navigatorSDTSTerms";
            this.navigatorSDTSTerms.Position = -1;
            this.navigatorSDTSTerms.TabStop = false;
            // 
            // textBoxSDTSPointVectorCount
            // 
            resources.ApplyResources( this.textBoxSDTSPointVectorCount, "textBoxSDTSPointVectorCount" );
            this.textBoxSDTSPointVectorCount.Name = "textBoxSDTSPointVectorCount";
            // 
            // comboBoxSDTSPointVectorType
            // 
            resources.ApplyResources( this.comboBoxSDTSPointVectorType, "comboBoxSDTSPointVectorType" );
            this.comboBoxSDTSPointVectorType.FormattingEnabled = true;
            this.comboBoxSDTSPointVectorType.Name = "comboBoxSDTSPointVectorType";
            // 
            // labelSDTSPointVectorCount
            // 
            resources.ApplyResources( this.labelSDTSPointVectorCount, "labelSDTSPointVectorCount" );
            this.labelSDTSPointVectorCount.Name = "labelSDTSPointVectorCount";
            // 
            // labelSDTSPointVectorType
            // 
            resources.ApplyResources( this.labelSDTSPointVectorType, "labelSDTSPointVectorType" );
            this.labelSDTSPointVectorType.Name = "labelSDTSPointVectorType";
            // 
            // textBoxVPFTopologyLevel
            // 
            resources.ApplyResources( this.textBoxVPFTopologyLevel, "textBoxVPFTopologyLevel" );
            this.textBoxVPFTopologyLevel.Name = "textBoxVPFTopologyLevel";
            // 
            // labelVPFTopologyLevel
            // 
            resources.ApplyResources( this.labelVPFTopologyLevel, "labelVPFTopologyLevel" );
            this.labelVPFTopologyLevel.Name = "labelVPFTopologyLevel";
            // 
            // radioButtonVPFTerms
            // 
            resources.ApplyResources( this.radioButtonVPFTerms, "radioButtonVPFTerms" );
            this.radioButtonVPFTerms.Name = "radioButtonVPFTerms";
            this.radioButtonVPFTerms.UseVisualStyleBackColor = true;
            this.radioButtonVPFTerms.CheckedChanged += new System.EventHandler( this.radioButtonVPFTerms_CheckedChanged );
            // 
            // radioButtonSDTSTerms
            // 
            this.tableLayoutPanel4.SetColumnSpan( this.radioButtonSDTSTerms, 3 );
            resources.ApplyResources( this.radioButtonSDTSTerms, "radioButtonSDTSTerms" );
            this.radioButtonSDTSTerms.Name = "radioButtonSDTSTerms";
            this.radioButtonSDTSTerms.CheckedChanged += new System.EventHandler( this.radioButtonSDTSTerms_CheckedChanged );
            // 
            // navigatorVPFTerms
            // 
            this.navigatorVPFTerms.BindingDataSource = null;
            this.navigatorVPFTerms.DeleteEnabled = false;
            resources.ApplyResources( this.navigatorVPFTerms, "navigatorVPFTerms" );
            this.navigatorVPFTerms.Name = "navigatorVPFTerms";
            this.navigatorVPFTerms.Position = -1;
            this.navigatorVPFTerms.TabStop = false;
            // 
            // textBoxVPFPointVectorCount
            // 
            resources.ApplyResources( this.textBoxVPFPointVectorCount, "textBoxVPFPointVectorCount" );
            this.textBoxVPFPointVectorCount.Name = "textBoxVPFPointVectorCount";
            // 
            // comboBoxVPFPointVectorType
            // 
            resources.ApplyResources( this.comboBoxVPFPointVectorType, "comboBoxVPFPointVectorType" );
            this.comboBoxVPFPointVectorType.FormattingEnabled = true;
            this.comboBoxVPFPointVectorType.Name = "comboBoxVPFPointVectorType";
            // 
            // labelVPFPointVectorCount
            // 
            resources.ApplyResources( this.labelVPFPointVectorCount, "labelVPFPointVectorCount" );
            this.labelVPFPointVectorCount.ForeColor = System.Drawing.SystemColors.ControlText;
            this.labelVPFPointVectorCount.Name = "labelVPFPointVectorCount";
            // 
            // labelVPFPointVectorType
            // 
            resources.ApplyResources( this.labelVPFPointVectorType, "labelVPFPointVectorType" );
            this.labelVPFPointVectorType.ForeColor = System.Drawing.SystemColors.ControlText;
            this.labelVPFPointVectorType.Name = "labelVPFPointVectorType";
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources( this.tableLayoutPanel1, "tableLayoutPanel1" );
            this.tableLayoutPanel1.Controls.Add( this.textBoxVerticalCount, 2, 4 );
            this.tableLayoutPanel1.Controls.Add( this.labelRasterObjectType, 1, 1 );
            this.tableLayoutPanel1.Controls.Add( this.labelVerticalCount, 1, 4 );
            this.tableLayoutPanel1.Controls.Add( this.comboBoxRasterObjectType, 2, 1 );
            this.tableLayoutPanel1.Controls.Add( this.labelRowCount, 1, 2 );
            this.tableLayoutPanel1.Controls.Add( this.textBoxColumnCount, 2, 3 );
            this.tableLayoutPanel1.Controls.Add( this.textBoxRowCount, 2, 2 );
            this.tableLayoutPanel1.Controls.Add( this.labelColumnCount, 1, 3 );
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // textBoxVerticalCount
            // 
            resources.ApplyResources( this.textBoxVerticalCount, "textBoxVerticalCount" );
            this.textBoxVerticalCount.Name = "textBoxVerticalCount";
            // 
            // labelRasterObjectType
            // 
            resources.ApplyResources( this.labelRasterObjectType, "labelRasterObjectType" );
            this.labelRasterObjectType.Name = "labelRasterObjectType";
            // 
            // labelVerticalCount
            // 
            resources.ApplyResources( this.labelVerticalCount, "labelVerticalCount" );
            this.labelVerticalCount.Name = "labelVerticalCount";
            // 
            // comboBoxRasterObjectType
            // 
            resources.ApplyResources( this.comboBoxRasterObjectType, "comboBoxRasterObjectType" );
            this.comboBoxRasterObjectType.FormattingEnabled = true;
            this.comboBoxRasterObjectType.Name = "comboBoxRasterObjectType";
            // 
            // labelRowCount
            // 
            resources.ApplyResources( this.labelRowCount, "labelRowCount" );
            this.labelRowCount.Name = "labelRowCount";
            // 
            // textBoxColumnCount
            // 
            resources.ApplyResources( this.textBoxColumnCount, "textBoxColumnCount" );
            this.textBoxColumnCount.Name = "textBoxColumnCount";
            // 
            // textBoxRowCount
            // 
            resources.ApplyResources( this.textBoxRowCount, "textBoxRowCount" );
            this.textBoxRowCount.Name = "textBoxRowCount";
            // 
            // labelColumnCount
            // 
            resources.ApplyResources( this.labelColumnCount, "labelColumnCount" );
            this.labelColumnCount.Name = "labelColumnCount";
            // 
            // tableLayoutPanel4
            // 
            resources.ApplyResources( this.tableLayoutPanel4, "tableLayoutPanel4" );
            this.tableLayoutPanel4.Controls.Add( this.labelSeperatorPrimaryContact, 0, 2 );
            this.tableLayoutPanel4.Controls.Add( this.radioButtonVPFTerms, 0, 1 );
            this.tableLayoutPanel4.Controls.Add( this.textBoxVPFTopologyLevel, 2, 1 );
            this.tableLayoutPanel4.Controls.Add( this._vectorObjectPanel, 0, 3 );
            this.tableLayoutPanel4.Controls.Add( this.radioButtonSDTSTerms, 0, 0 );
            this.tableLayoutPanel4.Controls.Add( this.labelVPFTopologyLevel, 1, 1 );
            this.tableLayoutPanel4.Name = "tableLayoutPanel4";
            // 
            // labelSeperatorPrimaryContact
            // 
            this.labelSeperatorPrimaryContact.BackColor = System.Drawing.SystemColors.ControlDark;
            this.tableLayoutPanel4.SetColumnSpan( this.labelSeperatorPrimaryContact, 4 );
            resources.ApplyResources( this.labelSeperatorPrimaryContact, "labelSeperatorPrimaryContact" );
            this.labelSeperatorPrimaryContact.Name = "labelSeperatorPrimaryContact";
            // 
            // _vectorObjectPanel
            // 
            this.tableLayoutPanel4.SetColumnSpan( this._vectorObjectPanel, 4 );
            resources.ApplyResources( this._vectorObjectPanel, "_vectorObjectPanel" );
            this._vectorObjectPanel.Name = "_vectorObjectPanel";
            // 
            // panelSDTS
            // 
            this.panelSDTS.BackColor = System.Drawing.Color.Transparent;
            this.panelSDTS.Controls.Add( this.tableLayoutPanel5 );
            resources.ApplyResources( this.panelSDTS, "panelSDTS" );
            this.panelSDTS.Name = "panelSDTS";
            // 
            // tableLayoutPanel5
            // 
            resources.ApplyResources( this.tableLayoutPanel5, "tableLayoutPanel5" );
            this.tableLayoutPanel5.Controls.Add( this.tableLayoutPanel6, 0, 0 );
            this.tableLayoutPanel5.Controls.Add( this.tableLayoutPanel9, 0, 1 );
            this.tableLayoutPanel5.Name = "tableLayoutPanel5";
            // 
            // tableLayoutPanel6
            // 
            resources.ApplyResources( this.tableLayoutPanel6, "tableLayoutPanel6" );
            this.tableLayoutPanel6.Controls.Add( this.label2, 0, 0 );
            this.tableLayoutPanel6.Controls.Add( this.navigatorSDTSTerms, 1, 0 );
            this.tableLayoutPanel6.Controls.Add( this.panel2, 2, 0 );
            this.tableLayoutPanel6.Name = "tableLayoutPanel6";
            // 
            // label2
            // 
            resources.ApplyResources( this.label2, "label2" );
            this.label2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label2.Name = "label2";
            // 
            // panel2
            // 
            resources.ApplyResources( this.panel2, "panel2" );
            this.panel2.Name = "panel2";
            // 
            // tableLayoutPanel9
            // 
            resources.ApplyResources( this.tableLayoutPanel9, "tableLayoutPanel9" );
            this.tableLayoutPanel9.Controls.Add( this.labelSDTSPointVectorType, 1, 0 );
            this.tableLayoutPanel9.Controls.Add( this.comboBoxSDTSPointVectorType, 2, 0 );
            this.tableLayoutPanel9.Controls.Add( this.textBoxSDTSPointVectorCount, 2, 1 );
            this.tableLayoutPanel9.Controls.Add( this.labelSDTSPointVectorCount, 1, 1 );
            this.tableLayoutPanel9.Name = "tableLayoutPanel9";
            // 
            // panelVPF
            // 
            this.panelVPF.BackColor = System.Drawing.Color.Transparent;
            this.panelVPF.Controls.Add( this.tableLayoutPanel7 );
            this.panelVPF.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources( this.panelVPF, "panelVPF" );
            this.panelVPF.Name = "panelVPF";
            // 
            // tableLayoutPanel7
            // 
            resources.ApplyResources( this.tableLayoutPanel7, "tableLayoutPanel7" );
            this.tableLayoutPanel7.Controls.Add( this.tableLayoutPanel8, 0, 0 );
            this.tableLayoutPanel7.Controls.Add( this.tableLayoutPanel10, 0, 1 );
            this.tableLayoutPanel7.Name = "tableLayoutPanel7";
            // 
            // tableLayoutPanel8
            // 
            resources.ApplyResources( this.tableLayoutPanel8, "tableLayoutPanel8" );
            this.tableLayoutPanel8.Controls.Add( this.label7, 0, 0 );
            this.tableLayoutPanel8.Controls.Add( this.navigatorVPFTerms, 1, 0 );
            this.tableLayoutPanel8.Controls.Add( this.panel3, 2, 0 );
            this.tableLayoutPanel8.Name = "tableLayoutPanel8";
            // 
            // label7
            // 
            resources.ApplyResources( this.label7, "label7" );
            this.label7.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label7.Name = "label7";
            // 
            // panel3
            // 
            resources.ApplyResources( this.panel3, "panel3" );
            this.panel3.Name = "panel3";
            // 
            // tableLayoutPanel10
            // 
            resources.ApplyResources( this.tableLayoutPanel10, "tableLayoutPanel10" );
            this.tableLayoutPanel10.Controls.Add( this.labelVPFPointVectorType, 1, 0 );
            this.tableLayoutPanel10.Controls.Add( this.comboBoxVPFPointVectorType, 2, 0 );
            this.tableLayoutPanel10.Controls.Add( this.textBoxVPFPointVectorCount, 2, 1 );
            this.tableLayoutPanel10.Controls.Add( this.labelVPFPointVectorCount, 1, 1 );
            this.tableLayoutPanel10.Name = "tableLayoutPanel10";
            // 
            // TopTableLayoutPanel
            // 
            resources.ApplyResources( this.TopTableLayoutPanel, "TopTableLayoutPanel" );
            this.TopTableLayoutPanel.Controls.Add( this.tableLayoutPanel2, 0, 0 );
            this.TopTableLayoutPanel.Controls.Add( this._dataObjectPanel, 0, 1 );
            this.TopTableLayoutPanel.Name = "TopTableLayoutPanel";
            // 
            // tableLayoutPanel2
            // 
            resources.ApplyResources( this.tableLayoutPanel2, "tableLayoutPanel2" );
            this.tableLayoutPanel2.Controls.Add( this.labelIndirectSpatialReference, 0, 0 );
            this.tableLayoutPanel2.Controls.Add( this.comboBoxDirectSpatialReferenceMethod, 1, 1 );
            this.tableLayoutPanel2.Controls.Add( this.textBoxIndirectSpatialReference, 1, 0 );
            this.tableLayoutPanel2.Controls.Add( this.labelDirectSpatialReferenceMethod, 0, 1 );
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            // 
            // _dataObjectPanel
            // 
            resources.ApplyResources( this._dataObjectPanel, "_dataObjectPanel" );
            this._dataObjectPanel.Name = "_dataObjectPanel";
            // 
            // _groupSpatialDataOrganization
            // 
            this._groupSpatialDataOrganization.Controls.Add( this.TopTableLayoutPanel );
            resources.ApplyResources( this._groupSpatialDataOrganization, "_groupSpatialDataOrganization" );
            this._groupSpatialDataOrganization.Name = "_groupSpatialDataOrganization";
            // 
            // _etcContainer
            // 
            resources.ApplyResources( this._etcContainer, "_etcContainer" );
            this._etcContainer.Name = "_etcContainer";
            // 
            // groupBoxPointVectorInfo
            // 
            this.groupBoxPointVectorInfo.Controls.Add( this.splitContainer1 );
            resources.ApplyResources( this.groupBoxPointVectorInfo, "groupBoxPointVectorInfo" );
            this.groupBoxPointVectorInfo.Name = "groupBoxPointVectorInfo";
            // 
            // splitContainer1
            // 
            resources.ApplyResources( this.splitContainer1, "splitContainer1" );
            this.splitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add( this.tableLayoutPanel3 );
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add( this.tableLayoutPanel4 );
            this.splitContainer1.TabStop = false;
            // 
            // tableLayoutPanel3
            // 
            resources.ApplyResources( this.tableLayoutPanel3, "tableLayoutPanel3" );
            this.tableLayoutPanel3.Controls.Add( this.label1, 1, 0 );
            this.tableLayoutPanel3.Controls.Add( this.label4, 0, 0 );
            this.tableLayoutPanel3.Name = "tableLayoutPanel3";
            // 
            // label1
            // 
            resources.ApplyResources( this.label1, "label1" );
            this.label1.BackColor = System.Drawing.SystemColors.ControlDark;
            this.label1.MaximumSize = new System.Drawing.Size( 0, 1 );
            this.label1.Name = "label1";
            // 
            // label4
            // 
            resources.ApplyResources( this.label4, "label4" );
            this.label4.Name = "label4";
            // 
            // groupBoxRasterInfo
            // 
            this.groupBoxRasterInfo.Controls.Add( this.splitContainer2 );
            resources.ApplyResources( this.groupBoxRasterInfo, "groupBoxRasterInfo" );
            this.groupBoxRasterInfo.Name = "groupBoxRasterInfo";
            // 
            // splitContainer2
            // 
            resources.ApplyResources( this.splitContainer2, "splitContainer2" );
            this.splitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitContainer2.Name = "splitContainer2";
            // 
            // splitContainer2.Panel1
            // 
            this.splitContainer2.Panel1.Controls.Add( this.tableLayoutPanel11 );
            // 
            // splitContainer2.Panel2
            // 
            this.splitContainer2.Panel2.Controls.Add( this.tableLayoutPanel1 );
            this.splitContainer2.TabStop = false;
            // 
            // tableLayoutPanel11
            // 
            resources.ApplyResources( this.tableLayoutPanel11, "tableLayoutPanel11" );
            this.tableLayoutPanel11.Controls.Add( this.label5, 1, 0 );
            this.tableLayoutPanel11.Controls.Add( this.label6, 0, 0 );
            this.tableLayoutPanel11.Name = "tableLayoutPanel11";
            // 
            // label5
            // 
            resources.ApplyResources( this.label5, "label5" );
            this.label5.BackColor = System.Drawing.SystemColors.ControlDark;
            this.label5.MaximumSize = new System.Drawing.Size( 0, 1 );
            this.label5.Name = "label5";
            // 
            // label6
            // 
            resources.ApplyResources( this.label6, "label6" );
            this.label6.Name = "label6";
            // 
            // FGDCSpatialDataOrganizationInfoPanel
            // 
            resources.ApplyResources( this, "$this" );
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add( this.groupBoxPointVectorInfo );
            this.Controls.Add( this.panelSDTS );
            this.Controls.Add( this.panelVPF );
            this.Controls.Add( this.groupBoxRasterInfo );
            this.Controls.Add( this._etcContainer );
            this.Controls.Add( this._groupSpatialDataOrganization );
            this.ForeColor = System.Drawing.SystemColors.ControlText;
            this.Name = "FGDCSpatialDataOrganizationInfoPanel";
            this.tableLayoutPanel1.ResumeLayout( false );
            this.tableLayoutPanel1.PerformLayout( );
            this.tableLayoutPanel4.ResumeLayout( false );
            this.tableLayoutPanel4.PerformLayout( );
            this.panelSDTS.ResumeLayout( false );
            this.tableLayoutPanel5.ResumeLayout( false );
            this.tableLayoutPanel6.ResumeLayout( false );
            this.tableLayoutPanel6.PerformLayout( );
            this.tableLayoutPanel9.ResumeLayout( false );
            this.tableLayoutPanel9.PerformLayout( );
            this.panelVPF.ResumeLayout( false );
            this.tableLayoutPanel7.ResumeLayout( false );
            this.tableLayoutPanel8.ResumeLayout( false );
            this.tableLayoutPanel8.PerformLayout( );
            this.tableLayoutPanel10.ResumeLayout( false );
            this.tableLayoutPanel10.PerformLayout( );
            this.TopTableLayoutPanel.ResumeLayout( false );
            this.tableLayoutPanel2.ResumeLayout( false );
            this.tableLayoutPanel2.PerformLayout( );
            this._groupSpatialDataOrganization.ResumeLayout( false );
            this.groupBoxPointVectorInfo.ResumeLayout( false );
            this.splitContainer1.Panel1.ResumeLayout( false );
            this.splitContainer1.Panel2.ResumeLayout( false );
            this.splitContainer1.ResumeLayout( false );
            this.tableLayoutPanel3.ResumeLayout( false );
            this.tableLayoutPanel3.PerformLayout( );
            this.groupBoxRasterInfo.ResumeLayout( false );
            this.splitContainer2.Panel1.ResumeLayout( false );
            this.splitContainer2.Panel2.ResumeLayout( false );
            this.splitContainer2.ResumeLayout( false );
            this.tableLayoutPanel11.ResumeLayout( false );
            this.tableLayoutPanel11.PerformLayout( );
            this.ResumeLayout( false );

        }

        #endregion

        private System.Windows.Forms.Label labelIndirectSpatialReference;
        private System.Windows.Forms.TextBox textBoxIndirectSpatialReference;
        private System.Windows.Forms.Label labelDirectSpatialReferenceMethod;
        private System.Windows.Forms.ComboBox comboBoxDirectSpatialReferenceMethod;
        private System.Windows.Forms.RadioButton radioButtonVPFTerms;
        private System.Windows.Forms.RadioButton radioButtonSDTSTerms;
        private System.Windows.Forms.TextBox textBoxSDTSPointVectorCount;
        private System.Windows.Forms.ComboBox comboBoxSDTSPointVectorType;
        private System.Windows.Forms.Label labelSDTSPointVectorCount;
        private System.Windows.Forms.Label labelSDTSPointVectorType;
        private System.Windows.Forms.TextBox textBoxVPFTopologyLevel;
        private System.Windows.Forms.Label labelVPFTopologyLevel;
        private global::Autodesk.Map.Metadata.Common.UI.PopupNavigator navigatorSDTSTerms;
        private System.Windows.Forms.ComboBox comboBoxRasterObjectType;
        private System.Windows.Forms.Label labelRasterObjectType;
        private System.Windows.Forms.TextBox textBoxVerticalCount;
        private System.Windows.Forms.Label labelVerticalCount;
        private System.Windows.Forms.TextBox textBoxColumnCount;
        private System.Windows.Forms.Label labelColumnCount;
        private System.Windows.Forms.TextBox textBoxRowCount;
        private System.Windows.Forms.Label labelRowCount;
        private System.Windows.Forms.TextBox textBoxVPFPointVectorCount;
        private System.Windows.Forms.ComboBox comboBoxVPFPointVectorType;
        private System.Windows.Forms.Label labelVPFPointVectorCount;
        private System.Windows.Forms.Label labelVPFPointVectorType;
        private global::Autodesk.Map.Metadata.Common.UI.PopupNavigator navigatorVPFTerms;
        private System.Windows.Forms.Panel panelVPF;
        private System.Windows.Forms.Panel panelSDTS;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TableLayoutPanel TopTableLayoutPanel;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
        private System.Windows.Forms.Panel _dataObjectPanel;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel4;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel5;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel6;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel7;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel8;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel9;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel10;
        private System.Windows.Forms.Panel _vectorObjectPanel;
        private System.Windows.Forms.Panel _groupSpatialDataOrganization;
        private global::Autodesk.Map.Metadata.Common.UI.ExpandableTabControl _etcContainer;
        private System.Windows.Forms.Panel groupBoxPointVectorInfo;
        private System.Windows.Forms.SplitContainer splitContainer1;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Panel groupBoxRasterInfo;
        private System.Windows.Forms.SplitContainer splitContainer2;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Label labelSeperatorPrimaryContact;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel3;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel11;
    }
}
