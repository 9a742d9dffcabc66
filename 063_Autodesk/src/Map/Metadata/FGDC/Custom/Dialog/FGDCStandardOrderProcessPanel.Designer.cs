using System;
using System.Windows.Forms;
using Autodesk.Gis.Map.UI;
using Autodesk.Map.Metadata.Common.UI;

namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
	partial class FGDCStandardOrderProcessPanel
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
			if ( disposing && ( components != null ) )
				components.Dispose();
			base.Dispose(disposing);
		}


		#region Component Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FGDCStandardOrderProcessPanel));
            this.radioButtonNondigitalForm = new System.Windows.Forms.RadioButton();
            this.radioButtonDigitalForm = new System.Windows.Forms.RadioButton();
            this.labelOrderingInstructions = new System.Windows.Forms.Label();
            this.textBoxOrderingInstructions = new System.Windows.Forms.TextBox();
            this.labelFees = new System.Windows.Forms.Label();
            this.labelTurearound = new System.Windows.Forms.Label();
            this.textBoxFees = new System.Windows.Forms.TextBox();
            this.textBoxTurnaround = new System.Windows.Forms.TextBox();
            this.textBoxNondigitalForm = new System.Windows.Forms.TextBox();
            this.tabControlDigitalForm = new System.Windows.Forms.TabControl();
            this.tabPageDigitalTransferInfo = new System.Windows.Forms.TabPage();
            this.tableLayoutPanel4 = new System.Windows.Forms.TableLayoutPanel();
            this.labelFormatName = new System.Windows.Forms.Label();
            this.textBoxFileDecompressionTechnique = new System.Windows.Forms.TextBox();
            this.comboBoxFormatName = new System.Windows.Forms.ComboBox();
            this.labelFileDecompressionTechnique = new System.Windows.Forms.Label();
            this.textBoxInformationContact = new System.Windows.Forms.TextBox();
            this.labelSpecification = new System.Windows.Forms.Label();
            this.textBoxSpecification = new System.Windows.Forms.TextBox();
            this.labelInformationContact = new System.Windows.Forms.Label();
            this.labelTransferSize = new System.Windows.Forms.Label();
            this.textBoxFormatVersion = new System.Windows.Forms.TextBox();
            this.labelFormatVersion = new System.Windows.Forms.Label();
            this.textBoxTransferSize = new System.Windows.Forms.TextBox();
            this.panel1 = new System.Windows.Forms.Panel();
            this.panel4 = new System.Windows.Forms.Panel();
            this.radioButtonDate = new System.Windows.Forms.RadioButton();
            this.panel2 = new System.Windows.Forms.Panel();
            this.radioButtonNumber = new System.Windows.Forms.RadioButton();
            this.tabPageOnlineOption = new System.Windows.Forms.TabPage();
            this.groupBoxOnlineCollection = new System.Windows.Forms.GroupBox();
            this.tableLayoutPanel11 = new System.Windows.Forms.TableLayoutPanel();
            this.groupBoxComputerContact = new System.Windows.Forms.GroupBox();
            this.tableLayoutPanelCOmputerContactInfor = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel6 = new System.Windows.Forms.TableLayoutPanel();
            this.radioButtonNetworkAddress = new System.Windows.Forms.RadioButton();
            this.radioButtonDialupInstructions = new System.Windows.Forms.RadioButton();
            this.panel3 = new System.Windows.Forms.Panel();
            this.navigatorComputerContact = new Autodesk.Map.Metadata.Common.UI.PopupNavigator();
            this.tableLayoutPanel9 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel10 = new System.Windows.Forms.TableLayoutPanel();
            this.labelAccessInstructions = new System.Windows.Forms.Label();
            this.textBoxAccessInstructions = new System.Windows.Forms.TextBox();
            this.labelOnlineComputerOperatingSystem = new System.Windows.Forms.Label();
            this.textBoxOnlineComputerOperatingSystem = new System.Windows.Forms.TextBox();
            this.navigatorOnlineTransfer = new Autodesk.Map.Metadata.Common.UI.PopupNavigator();
            this.tabPageOfflineOption = new System.Windows.Forms.TabPage();
            this.groupBoxOfflineCollection = new System.Windows.Forms.GroupBox();
            this.tableLayoutPanel12 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel13 = new System.Windows.Forms.TableLayoutPanel();
            this.label10 = new System.Windows.Forms.Label();
            this.comboBoxOfflineMedia = new System.Windows.Forms.ComboBox();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.tableLayoutPanel14 = new System.Windows.Forms.TableLayoutPanel();
            this.label11 = new System.Windows.Forms.Label();
            this.navigatorRecordingDensity = new Autodesk.Map.Metadata.Common.UI.PopupNavigator();
            this.label12 = new System.Windows.Forms.Label();
            this.textBoxRecordingDensityUnits = new System.Windows.Forms.TextBox();
            this.textBoxRecordingDensity = new System.Windows.Forms.TextBox();
            this.tableLayoutPanel15 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel16 = new System.Windows.Forms.TableLayoutPanel();
            this.textBoxRecordingFormat = new System.Windows.Forms.TextBox();
            this.navigatorRecordingFormat = new Autodesk.Map.Metadata.Common.UI.PopupNavigator();
            this.label13 = new System.Windows.Forms.Label();
            this.tableLayoutPanel17 = new System.Windows.Forms.TableLayoutPanel();
            this.textBoxCompatibilityInformation = new System.Windows.Forms.TextBox();
            this.label14 = new System.Windows.Forms.Label();
            this.navigatorOfflineTransfer = new Autodesk.Map.Metadata.Common.UI.PopupNavigator();
            this.panelDialupInstruction = new System.Windows.Forms.Panel();
            this.tableLayoutPanel8 = new System.Windows.Forms.TableLayoutPanel();
            this.label1 = new System.Windows.Forms.Label();
            this.textBoxLowestBPS = new System.Windows.Forms.TextBox();
            this.label8 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.navigatorDialupFileName = new Autodesk.Map.Metadata.Common.UI.PopupNavigator();
            this.textBoxHighestBPS = new System.Windows.Forms.TextBox();
            this.navigatorDialupTelephone = new Autodesk.Map.Metadata.Common.UI.PopupNavigator();
            this.label3 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.comboBoxDateBits = new System.Windows.Forms.ComboBox();
            this.textBoxDialupFileName = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.textBoxDialupTelephone = new System.Windows.Forms.TextBox();
            this.label7 = new System.Windows.Forms.Label();
            this.comboBoxStopBits = new System.Windows.Forms.ComboBox();
            this.label5 = new System.Windows.Forms.Label();
            this.comboBoxCompression = new System.Windows.Forms.ComboBox();
            this.comboBoxParity = new System.Windows.Forms.ComboBox();
            this.panelNetwork = new System.Windows.Forms.Panel();
            this.tableLayoutPanel7 = new System.Windows.Forms.TableLayoutPanel();
            this.navigatorNetworkResourceName = new Autodesk.Map.Metadata.Common.UI.PopupNavigator();
            this.labelNetworkResourceName = new System.Windows.Forms.Label();
            this.textBoxNetworkResourceName = new System.Windows.Forms.TextBox();
            this.navigatorDigitalForm = new Autodesk.Map.Metadata.Common.UI.PopupNavigator();
            this._mainPanelNonDigital = new System.Windows.Forms.Panel();
            this.splitContainerDetail = new System.Windows.Forms.SplitContainer();
            this.labelLine = new System.Windows.Forms.Label();
            this.labelType = new System.Windows.Forms.Label();
            this.tableLayoutPanel3 = new System.Windows.Forms.TableLayoutPanel();
            this._groupStandardOrderProcess = new System.Windows.Forms.Panel();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this._mainPanel = new System.Windows.Forms.Panel();
            this._groupGeneralInfo = new System.Windows.Forms.Panel();
            this._etcContainer = new Autodesk.Map.Metadata.Common.UI.ExpandableTabControl();
            this._mainPanelDigital = new System.Windows.Forms.Panel();
            this.splitContainerDigital = new System.Windows.Forms.SplitContainer();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.label16 = new System.Windows.Forms.Label();
            this.tableLayoutPanel18 = new System.Windows.Forms.TableLayoutPanel();
            this.label17 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.tabControlDigitalForm.SuspendLayout();
            this.tabPageDigitalTransferInfo.SuspendLayout();
            this.tableLayoutPanel4.SuspendLayout();
            this.panel1.SuspendLayout();
            this.panel4.SuspendLayout();
            this.panel2.SuspendLayout();
            this.tabPageOnlineOption.SuspendLayout();
            this.groupBoxOnlineCollection.SuspendLayout();
            this.tableLayoutPanel11.SuspendLayout();
            this.groupBoxComputerContact.SuspendLayout();
            this.tableLayoutPanelCOmputerContactInfor.SuspendLayout();
            this.tableLayoutPanel6.SuspendLayout();
            this.tableLayoutPanel9.SuspendLayout();
            this.tableLayoutPanel10.SuspendLayout();
            this.tabPageOfflineOption.SuspendLayout();
            this.groupBoxOfflineCollection.SuspendLayout();
            this.tableLayoutPanel12.SuspendLayout();
            this.tableLayoutPanel13.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.tableLayoutPanel14.SuspendLayout();
            this.tableLayoutPanel15.SuspendLayout();
            this.tableLayoutPanel16.SuspendLayout();
            this.tableLayoutPanel17.SuspendLayout();
            this.panelDialupInstruction.SuspendLayout();
            this.tableLayoutPanel8.SuspendLayout();
            this.panelNetwork.SuspendLayout();
            this.tableLayoutPanel7.SuspendLayout();
            this._mainPanelNonDigital.SuspendLayout();
            this.splitContainerDetail.Panel1.SuspendLayout();
            this.splitContainerDetail.Panel2.SuspendLayout();
            this.splitContainerDetail.SuspendLayout();
            this.tableLayoutPanel3.SuspendLayout();
            this._groupStandardOrderProcess.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this._groupGeneralInfo.SuspendLayout();
            this._mainPanelDigital.SuspendLayout();
            this.splitContainerDigital.Panel1.SuspendLayout();
            this.splitContainerDigital.Panel2.SuspendLayout();
            this.splitContainerDigital.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.tableLayoutPanel18.SuspendLayout();
            this.SuspendLayout();
            // 
            // radioButtonNondigitalForm
            // 
            resources.ApplyResources(this.radioButtonNondigitalForm, "radioButtonNondigitalForm");
            this.radioButtonNondigitalForm.Name = "radioButtonNondigitalForm";
            this.radioButtonNondigitalForm.TabStop = true;
            this.radioButtonNondigitalForm.UseVisualStyleBackColor = true;
            this.radioButtonNondigitalForm.CheckedChanged += new System.EventHandler(this.radioButtonNondigitalForm_CheckedChanged);
            // 
            // radioButtonDigitalForm
            // 
            resources.ApplyResources(this.radioButtonDigitalForm, "radioButtonDigitalForm");
            this.radioButtonDigitalForm.Name = "radioButtonDigitalForm";
            this.radioButtonDigitalForm.TabStop = true;
            this.radioButtonDigitalForm.UseVisualStyleBackColor = true;
            this.radioButtonDigitalForm.CheckedChanged += new System.EventHandler(this.radioButtonDigitalForm_CheckedChanged);
            // 
            // labelOrderingInstructions
            // 
            resources.ApplyResources(this.labelOrderingInstructions, "labelOrderingInstructions");
            this.labelOrderingInstructions.Name = "labelOrderingInstructions";
            // 
            // textBoxOrderingInstructions
            // 
            this.textBoxOrderingInstructions.AcceptsReturn = true;
            resources.ApplyResources(this.textBoxOrderingInstructions, "textBoxOrderingInstructions");
            this.textBoxOrderingInstructions.Name = "textBoxOrderingInstructions";
            // 
            // labelFees
            // 
            resources.ApplyResources(this.labelFees, "labelFees");
            this.labelFees.Name = "labelFees";
            // 
            // labelTurearound
            // 
            resources.ApplyResources(this.labelTurearound, "labelTurearound");
            this.labelTurearound.Name = "labelTurearound";
            // 
            // textBoxFees
            // 
            resources.ApplyResources(this.textBoxFees, "textBoxFees");
            this.textBoxFees.Name = "textBoxFees";
            // 
            // textBoxTurnaround
            // 
            resources.ApplyResources(this.textBoxTurnaround, "textBoxTurnaround");
            this.textBoxTurnaround.Name = "textBoxTurnaround";
            // 
            // textBoxNondigitalForm
            // 
            this.textBoxNondigitalForm.AcceptsReturn = true;
            resources.ApplyResources(this.textBoxNondigitalForm, "textBoxNondigitalForm");
            this.textBoxNondigitalForm.Name = "textBoxNondigitalForm";
            // 
            // tabControlDigitalForm
            // 
            this.tabControlDigitalForm.Controls.Add(this.tabPageDigitalTransferInfo);
            this.tabControlDigitalForm.Controls.Add(this.tabPageOnlineOption);
            this.tabControlDigitalForm.Controls.Add(this.tabPageOfflineOption);
            resources.ApplyResources(this.tabControlDigitalForm, "tabControlDigitalForm");
            this.tabControlDigitalForm.Name = "tabControlDigitalForm";
            this.tabControlDigitalForm.SelectedIndex = 0;
            // 
            // tabPageDigitalTransferInfo
            // 
            this.tabPageDigitalTransferInfo.BackColor = System.Drawing.SystemColors.Control;
            this.tabPageDigitalTransferInfo.Controls.Add(this.tableLayoutPanel4);
            resources.ApplyResources(this.tabPageDigitalTransferInfo, "tabPageDigitalTransferInfo");
            this.tabPageDigitalTransferInfo.Name = "tabPageDigitalTransferInfo";
            // 
            // tableLayoutPanel4
            // 
            resources.ApplyResources(this.tableLayoutPanel4, "tableLayoutPanel4");
            this.tableLayoutPanel4.Controls.Add(this.labelFormatName, 1, 1);
            this.tableLayoutPanel4.Controls.Add(this.textBoxFileDecompressionTechnique, 2, 13);
            this.tableLayoutPanel4.Controls.Add(this.comboBoxFormatName, 2, 1);
            this.tableLayoutPanel4.Controls.Add(this.labelFileDecompressionTechnique, 1, 13);
            this.tableLayoutPanel4.Controls.Add(this.textBoxInformationContact, 2, 11);
            this.tableLayoutPanel4.Controls.Add(this.labelSpecification, 1, 3);
            this.tableLayoutPanel4.Controls.Add(this.textBoxSpecification, 2, 3);
            this.tableLayoutPanel4.Controls.Add(this.labelInformationContact, 1, 11);
            this.tableLayoutPanel4.Controls.Add(this.labelTransferSize, 1, 9);
            this.tableLayoutPanel4.Controls.Add(this.textBoxFormatVersion, 2, 5);
            this.tableLayoutPanel4.Controls.Add(this.labelFormatVersion, 1, 5);
            this.tableLayoutPanel4.Controls.Add(this.textBoxTransferSize, 2, 9);
            this.tableLayoutPanel4.Controls.Add(this.panel1, 1, 7);
            this.tableLayoutPanel4.Name = "tableLayoutPanel4";
            // 
            // labelFormatName
            // 
            resources.ApplyResources(this.labelFormatName, "labelFormatName");
            this.labelFormatName.Name = "labelFormatName";
            // 
            // textBoxFileDecompressionTechnique
            // 
            resources.ApplyResources(this.textBoxFileDecompressionTechnique, "textBoxFileDecompressionTechnique");
            this.textBoxFileDecompressionTechnique.Name = "textBoxFileDecompressionTechnique";
            // 
            // comboBoxFormatName
            // 
            resources.ApplyResources(this.comboBoxFormatName, "comboBoxFormatName");
            this.comboBoxFormatName.FormattingEnabled = true;
            this.comboBoxFormatName.Name = "comboBoxFormatName";
            // 
            // labelFileDecompressionTechnique
            // 
            resources.ApplyResources(this.labelFileDecompressionTechnique, "labelFileDecompressionTechnique");
            this.labelFileDecompressionTechnique.Name = "labelFileDecompressionTechnique";
            // 
            // textBoxInformationContact
            // 
            resources.ApplyResources(this.textBoxInformationContact, "textBoxInformationContact");
            this.textBoxInformationContact.Name = "textBoxInformationContact";
            // 
            // labelSpecification
            // 
            resources.ApplyResources(this.labelSpecification, "labelSpecification");
            this.labelSpecification.Name = "labelSpecification";
            // 
            // textBoxSpecification
            // 
            resources.ApplyResources(this.textBoxSpecification, "textBoxSpecification");
            this.textBoxSpecification.Name = "textBoxSpecification";
            // 
            // labelInformationContact
            // 
            resources.ApplyResources(this.labelInformationContact, "labelInformationContact");
            this.labelInformationContact.Name = "labelInformationContact";
            // 
            // labelTransferSize
            // 
            resources.ApplyResources(this.labelTransferSize, "labelTransferSize");
            this.labelTransferSize.Name = "labelTransferSize";
            // 
            // textBoxFormatVersion
            // 
            resources.ApplyResources(this.textBoxFormatVersion, "textBoxFormatVersion");
            this.textBoxFormatVersion.Name = "textBoxFormatVersion";
            // 
            // labelFormatVersion
            // 
            resources.ApplyResources(this.labelFormatVersion, "labelFormatVersion");
            this.labelFormatVersion.Name = "labelFormatVersion";
            // 
            // textBoxTransferSize
            // 
            resources.ApplyResources(this.textBoxTransferSize, "textBoxTransferSize");
            this.textBoxTransferSize.Name = "textBoxTransferSize";
            // 
            // panel1
            // 
            this.panel1.BackColor = System.Drawing.SystemColors.Control;
            this.tableLayoutPanel4.SetColumnSpan(this.panel1, 2);
            this.panel1.Controls.Add(this.panel4);
            this.panel1.Controls.Add(this.panel2);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // panel4
            // 
            this.panel4.BackColor = System.Drawing.SystemColors.Control;
            this.panel4.Controls.Add(this.radioButtonDate);
            resources.ApplyResources(this.panel4, "panel4");
            this.panel4.Name = "panel4";
            // 
            // radioButtonDate
            // 
            this.radioButtonDate.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.radioButtonDate, "radioButtonDate");
            this.radioButtonDate.Name = "radioButtonDate";
            this.radioButtonDate.TabStop = true;
            this.radioButtonDate.UseVisualStyleBackColor = false;
            this.radioButtonDate.CheckedChanged += new System.EventHandler(this.radioButtonDate_CheckedChanged);
            // 
            // panel2
            // 
            this.panel2.BackColor = System.Drawing.SystemColors.Control;
            this.panel2.Controls.Add(this.radioButtonNumber);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // radioButtonNumber
            // 
            this.radioButtonNumber.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.radioButtonNumber, "radioButtonNumber");
            this.radioButtonNumber.Name = "radioButtonNumber";
            this.radioButtonNumber.TabStop = true;
            this.radioButtonNumber.UseVisualStyleBackColor = false;
            this.radioButtonNumber.CheckedChanged += new System.EventHandler(this.radioButtonNumber_CheckedChanged);
            // 
            // tabPageOnlineOption
            // 
            this.tabPageOnlineOption.BackColor = System.Drawing.Color.Transparent;
            this.tabPageOnlineOption.Controls.Add(this.groupBoxOnlineCollection);
            resources.ApplyResources(this.tabPageOnlineOption, "tabPageOnlineOption");
            this.tabPageOnlineOption.Name = "tabPageOnlineOption";
            this.tabPageOnlineOption.UseVisualStyleBackColor = true;
            // 
            // groupBoxOnlineCollection
            // 
            this.groupBoxOnlineCollection.BackColor = System.Drawing.SystemColors.Control;
            this.groupBoxOnlineCollection.Controls.Add(this.tableLayoutPanel11);
            this.groupBoxOnlineCollection.Controls.Add(this.navigatorOnlineTransfer);
            resources.ApplyResources(this.groupBoxOnlineCollection, "groupBoxOnlineCollection");
            this.groupBoxOnlineCollection.Name = "groupBoxOnlineCollection";
            this.groupBoxOnlineCollection.TabStop = false;
            // 
            // tableLayoutPanel11
            // 
            resources.ApplyResources(this.tableLayoutPanel11, "tableLayoutPanel11");
            this.tableLayoutPanel11.Controls.Add(this.groupBoxComputerContact, 0, 0);
            this.tableLayoutPanel11.Controls.Add(this.tableLayoutPanel9, 0, 1);
            this.tableLayoutPanel11.Name = "tableLayoutPanel11";
            // 
            // groupBoxComputerContact
            // 
            this.groupBoxComputerContact.BackColor = System.Drawing.SystemColors.Control;
            this.groupBoxComputerContact.Controls.Add(this.tableLayoutPanelCOmputerContactInfor);
            this.groupBoxComputerContact.Controls.Add(this.navigatorComputerContact);
            resources.ApplyResources(this.groupBoxComputerContact, "groupBoxComputerContact");
            this.groupBoxComputerContact.Name = "groupBoxComputerContact";
            this.groupBoxComputerContact.TabStop = false;
            // 
            // tableLayoutPanelCOmputerContactInfor
            // 
            resources.ApplyResources(this.tableLayoutPanelCOmputerContactInfor, "tableLayoutPanelCOmputerContactInfor");
            this.tableLayoutPanelCOmputerContactInfor.Controls.Add(this.tableLayoutPanel6, 0, 0);
            this.tableLayoutPanelCOmputerContactInfor.Controls.Add(this.panel3, 0, 1);
            this.tableLayoutPanelCOmputerContactInfor.Name = "tableLayoutPanelCOmputerContactInfor";
            // 
            // tableLayoutPanel6
            // 
            resources.ApplyResources(this.tableLayoutPanel6, "tableLayoutPanel6");
            this.tableLayoutPanel6.Controls.Add(this.radioButtonNetworkAddress, 1, 0);
            this.tableLayoutPanel6.Controls.Add(this.radioButtonDialupInstructions, 2, 0);
            this.tableLayoutPanel6.Name = "tableLayoutPanel6";
            // 
            // radioButtonNetworkAddress
            // 
            resources.ApplyResources(this.radioButtonNetworkAddress, "radioButtonNetworkAddress");
            this.radioButtonNetworkAddress.Name = "radioButtonNetworkAddress";
            this.radioButtonNetworkAddress.TabStop = true;
            this.radioButtonNetworkAddress.UseVisualStyleBackColor = true;
            this.radioButtonNetworkAddress.CheckedChanged += new System.EventHandler(this.radioButtonNetworkAddress_CheckedChanged);
            // 
            // radioButtonDialupInstructions
            // 
            resources.ApplyResources(this.radioButtonDialupInstructions, "radioButtonDialupInstructions");
            this.radioButtonDialupInstructions.Name = "radioButtonDialupInstructions";
            this.radioButtonDialupInstructions.TabStop = true;
            this.radioButtonDialupInstructions.UseVisualStyleBackColor = true;
            this.radioButtonDialupInstructions.CheckedChanged += new System.EventHandler(this.radioButtonDialupInstructions_CheckedChanged);
            // 
            // panel3
            // 
            resources.ApplyResources(this.panel3, "panel3");
            this.panel3.Name = "panel3";
            // 
            // navigatorComputerContact
            // 
            this.navigatorComputerContact.BindingDataSource = null;
            this.navigatorComputerContact.DeleteEnabled = false;
            resources.ApplyResources(this.navigatorComputerContact, "navigatorComputerContact");
            this.navigatorComputerContact.Name = "navigatorComputerContact";
            this.navigatorComputerContact.Position = -1;
            this.navigatorComputerContact.TabStop = false;
            // 
            // tableLayoutPanel9
            // 
            resources.ApplyResources(this.tableLayoutPanel9, "tableLayoutPanel9");
            this.tableLayoutPanel9.Controls.Add(this.tableLayoutPanel10, 1, 0);
            this.tableLayoutPanel9.Controls.Add(this.labelOnlineComputerOperatingSystem, 1, 1);
            this.tableLayoutPanel9.Controls.Add(this.textBoxOnlineComputerOperatingSystem, 1, 2);
            this.tableLayoutPanel9.Name = "tableLayoutPanel9";
            // 
            // tableLayoutPanel10
            // 
            resources.ApplyResources(this.tableLayoutPanel10, "tableLayoutPanel10");
            this.tableLayoutPanel10.Controls.Add(this.labelAccessInstructions, 0, 0);
            this.tableLayoutPanel10.Controls.Add(this.textBoxAccessInstructions, 1, 0);
            this.tableLayoutPanel10.Name = "tableLayoutPanel10";
            // 
            // labelAccessInstructions
            // 
            resources.ApplyResources(this.labelAccessInstructions, "labelAccessInstructions");
            this.labelAccessInstructions.Name = "labelAccessInstructions";
            // 
            // textBoxAccessInstructions
            // 
            resources.ApplyResources(this.textBoxAccessInstructions, "textBoxAccessInstructions");
            this.textBoxAccessInstructions.Name = "textBoxAccessInstructions";
            // 
            // labelOnlineComputerOperatingSystem
            // 
            resources.ApplyResources(this.labelOnlineComputerOperatingSystem, "labelOnlineComputerOperatingSystem");
            this.labelOnlineComputerOperatingSystem.Name = "labelOnlineComputerOperatingSystem";
            // 
            // textBoxOnlineComputerOperatingSystem
            // 
            resources.ApplyResources(this.textBoxOnlineComputerOperatingSystem, "textBoxOnlineComputerOperatingSystem");
            this.textBoxOnlineComputerOperatingSystem.Name = "textBoxOnlineComputerOperatingSystem";
            // 
            // navigatorOnlineTransfer
            // 
            this.navigatorOnlineTransfer.BindingDataSource = null;
            this.navigatorOnlineTransfer.DeleteEnabled = false;
            resources.ApplyResources(this.navigatorOnlineTransfer, "navigatorOnlineTransfer");
            this.navigatorOnlineTransfer.Name = "navigatorOnlineTransfer";
            this.navigatorOnlineTransfer.Position = -1;
            this.navigatorOnlineTransfer.TabStop = false;
            // 
            // tabPageOfflineOption
            // 
            this.tabPageOfflineOption.BackColor = System.Drawing.Color.Transparent;
            this.tabPageOfflineOption.Controls.Add(this.groupBoxOfflineCollection);
            resources.ApplyResources(this.tabPageOfflineOption, "tabPageOfflineOption");
            this.tabPageOfflineOption.Name = "tabPageOfflineOption";
            this.tabPageOfflineOption.UseVisualStyleBackColor = true;
            // 
            // groupBoxOfflineCollection
            // 
            this.groupBoxOfflineCollection.BackColor = System.Drawing.SystemColors.Control;
            this.groupBoxOfflineCollection.Controls.Add(this.tableLayoutPanel12);
            this.groupBoxOfflineCollection.Controls.Add(this.navigatorOfflineTransfer);
            resources.ApplyResources(this.groupBoxOfflineCollection, "groupBoxOfflineCollection");
            this.groupBoxOfflineCollection.Name = "groupBoxOfflineCollection";
            this.groupBoxOfflineCollection.TabStop = false;
            // 
            // tableLayoutPanel12
            // 
            resources.ApplyResources(this.tableLayoutPanel12, "tableLayoutPanel12");
            this.tableLayoutPanel12.Controls.Add(this.tableLayoutPanel13, 0, 1);
            this.tableLayoutPanel12.Controls.Add(this.groupBox1, 0, 3);
            this.tableLayoutPanel12.Controls.Add(this.tableLayoutPanel15, 0, 5);
            this.tableLayoutPanel12.Name = "tableLayoutPanel12";
            // 
            // tableLayoutPanel13
            // 
            resources.ApplyResources(this.tableLayoutPanel13, "tableLayoutPanel13");
            this.tableLayoutPanel13.Controls.Add(this.label10, 1, 0);
            this.tableLayoutPanel13.Controls.Add(this.comboBoxOfflineMedia, 2, 0);
            this.tableLayoutPanel13.Name = "tableLayoutPanel13";
            // 
            // label10
            // 
            resources.ApplyResources(this.label10, "label10");
            this.label10.Name = "label10";
            // 
            // comboBoxOfflineMedia
            // 
            resources.ApplyResources(this.comboBoxOfflineMedia, "comboBoxOfflineMedia");
            this.comboBoxOfflineMedia.FormattingEnabled = true;
            this.comboBoxOfflineMedia.Name = "comboBoxOfflineMedia";
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.tableLayoutPanel14);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // tableLayoutPanel14
            // 
            resources.ApplyResources(this.tableLayoutPanel14, "tableLayoutPanel14");
            this.tableLayoutPanel14.Controls.Add(this.label11, 0, 0);
            this.tableLayoutPanel14.Controls.Add(this.navigatorRecordingDensity, 2, 0);
            this.tableLayoutPanel14.Controls.Add(this.label12, 0, 2);
            this.tableLayoutPanel14.Controls.Add(this.textBoxRecordingDensityUnits, 1, 2);
            this.tableLayoutPanel14.Controls.Add(this.textBoxRecordingDensity, 1, 0);
            this.tableLayoutPanel14.Name = "tableLayoutPanel14";
            // 
            // label11
            // 
            resources.ApplyResources(this.label11, "label11");
            this.label11.Name = "label11";
            // 
            // navigatorRecordingDensity
            // 
            this.navigatorRecordingDensity.BindingDataSource = null;
            this.navigatorRecordingDensity.DeleteEnabled = false;
            resources.ApplyResources(this.navigatorRecordingDensity, "navigatorRecordingDensity");
            this.navigatorRecordingDensity.Name = "navigatorRecordingDensity";
            this.navigatorRecordingDensity.Position = -1;
            this.navigatorRecordingDensity.TabStop = false;
            // 
            // label12
            // 
            resources.ApplyResources(this.label12, "label12");
            this.label12.Name = "label12";
            // 
            // textBoxRecordingDensityUnits
            // 
            resources.ApplyResources(this.textBoxRecordingDensityUnits, "textBoxRecordingDensityUnits");
            this.textBoxRecordingDensityUnits.Name = "textBoxRecordingDensityUnits";
            // 
            // textBoxRecordingDensity
            // 
            resources.ApplyResources(this.textBoxRecordingDensity, "textBoxRecordingDensity");
            this.textBoxRecordingDensity.Name = "textBoxRecordingDensity";
            // 
            // tableLayoutPanel15
            // 
            resources.ApplyResources(this.tableLayoutPanel15, "tableLayoutPanel15");
            this.tableLayoutPanel15.Controls.Add(this.tableLayoutPanel16, 0, 1);
            this.tableLayoutPanel15.Controls.Add(this.tableLayoutPanel17, 0, 3);
            this.tableLayoutPanel15.Name = "tableLayoutPanel15";
            // 
            // tableLayoutPanel16
            // 
            resources.ApplyResources(this.tableLayoutPanel16, "tableLayoutPanel16");
            this.tableLayoutPanel16.Controls.Add(this.textBoxRecordingFormat, 1, 0);
            this.tableLayoutPanel16.Controls.Add(this.navigatorRecordingFormat, 2, 0);
            this.tableLayoutPanel16.Controls.Add(this.label13, 0, 0);
            this.tableLayoutPanel16.Name = "tableLayoutPanel16";
            // 
            // textBoxRecordingFormat
            // 
            resources.ApplyResources(this.textBoxRecordingFormat, "textBoxRecordingFormat");
            this.textBoxRecordingFormat.Name = "textBoxRecordingFormat";
            // 
            // navigatorRecordingFormat
            // 
            this.navigatorRecordingFormat.BindingDataSource = null;
            this.navigatorRecordingFormat.DeleteEnabled = false;
            resources.ApplyResources(this.navigatorRecordingFormat, "navigatorRecordingFormat");
            this.navigatorRecordingFormat.Name = "navigatorRecordingFormat";
            this.navigatorRecordingFormat.Position = -1;
            this.navigatorRecordingFormat.TabStop = false;
            // 
            // label13
            // 
            resources.ApplyResources(this.label13, "label13");
            this.label13.Name = "label13";
            // 
            // tableLayoutPanel17
            // 
            resources.ApplyResources(this.tableLayoutPanel17, "tableLayoutPanel17");
            this.tableLayoutPanel17.Controls.Add(this.textBoxCompatibilityInformation, 1, 0);
            this.tableLayoutPanel17.Controls.Add(this.label14, 0, 0);
            this.tableLayoutPanel17.Name = "tableLayoutPanel17";
            // 
            // textBoxCompatibilityInformation
            // 
            resources.ApplyResources(this.textBoxCompatibilityInformation, "textBoxCompatibilityInformation");
            this.textBoxCompatibilityInformation.Name = "textBoxCompatibilityInformation";
            // 
            // label14
            // 
            resources.ApplyResources(this.label14, "label14");
            this.label14.Name = "label14";
            // 
            // navigatorOfflineTransfer
            // 
            this.navigatorOfflineTransfer.BindingDataSource = null;
            this.navigatorOfflineTransfer.DeleteEnabled = false;
            resources.ApplyResources(this.navigatorOfflineTransfer, "navigatorOfflineTransfer");
            this.navigatorOfflineTransfer.Name = "navigatorOfflineTransfer";
            this.navigatorOfflineTransfer.Position = -1;
            this.navigatorOfflineTransfer.TabStop = false;
            // 
            // panelDialupInstruction
            // 
            this.panelDialupInstruction.Controls.Add(this.tableLayoutPanel8);
            resources.ApplyResources(this.panelDialupInstruction, "panelDialupInstruction");
            this.panelDialupInstruction.Name = "panelDialupInstruction";
            // 
            // tableLayoutPanel8
            // 
            resources.ApplyResources(this.tableLayoutPanel8, "tableLayoutPanel8");
            this.tableLayoutPanel8.Controls.Add(this.label1, 1, 0);
            this.tableLayoutPanel8.Controls.Add(this.textBoxLowestBPS, 2, 0);
            this.tableLayoutPanel8.Controls.Add(this.label8, 1, 7);
            this.tableLayoutPanel8.Controls.Add(this.label2, 1, 1);
            this.tableLayoutPanel8.Controls.Add(this.navigatorDialupFileName, 3, 7);
            this.tableLayoutPanel8.Controls.Add(this.textBoxHighestBPS, 2, 1);
            this.tableLayoutPanel8.Controls.Add(this.navigatorDialupTelephone, 3, 6);
            this.tableLayoutPanel8.Controls.Add(this.label3, 1, 2);
            this.tableLayoutPanel8.Controls.Add(this.label6, 1, 5);
            this.tableLayoutPanel8.Controls.Add(this.comboBoxDateBits, 2, 2);
            this.tableLayoutPanel8.Controls.Add(this.textBoxDialupFileName, 2, 7);
            this.tableLayoutPanel8.Controls.Add(this.label4, 1, 3);
            this.tableLayoutPanel8.Controls.Add(this.textBoxDialupTelephone, 2, 6);
            this.tableLayoutPanel8.Controls.Add(this.label7, 1, 6);
            this.tableLayoutPanel8.Controls.Add(this.comboBoxStopBits, 2, 3);
            this.tableLayoutPanel8.Controls.Add(this.label5, 1, 4);
            this.tableLayoutPanel8.Controls.Add(this.comboBoxCompression, 2, 5);
            this.tableLayoutPanel8.Controls.Add(this.comboBoxParity, 2, 4);
            this.tableLayoutPanel8.Name = "tableLayoutPanel8";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // textBoxLowestBPS
            // 
            resources.ApplyResources(this.textBoxLowestBPS, "textBoxLowestBPS");
            this.textBoxLowestBPS.Name = "textBoxLowestBPS";
            // 
            // label8
            // 
            resources.ApplyResources(this.label8, "label8");
            this.label8.Name = "label8";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // navigatorDialupFileName
            // 
            this.navigatorDialupFileName.BindingDataSource = null;
            this.navigatorDialupFileName.DeleteEnabled = false;
            resources.ApplyResources(this.navigatorDialupFileName, "navigatorDialupFileName");
            this.navigatorDialupFileName.Name = "navigatorDialupFileName";
            this.navigatorDialupFileName.Position = -1;
            this.navigatorDialupFileName.TabStop = false;
            // 
            // textBoxHighestBPS
            // 
            resources.ApplyResources(this.textBoxHighestBPS, "textBoxHighestBPS");
            this.textBoxHighestBPS.Name = "textBoxHighestBPS";
            // 
            // navigatorDialupTelephone
            // 
            this.navigatorDialupTelephone.BindingDataSource = null;
            this.navigatorDialupTelephone.DeleteEnabled = false;
            resources.ApplyResources(this.navigatorDialupTelephone, "navigatorDialupTelephone");
            this.navigatorDialupTelephone.Name = "navigatorDialupTelephone";
            this.navigatorDialupTelephone.Position = -1;
            this.navigatorDialupTelephone.TabStop = false;
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // comboBoxDateBits
            // 
            resources.ApplyResources(this.comboBoxDateBits, "comboBoxDateBits");
            this.comboBoxDateBits.FormattingEnabled = true;
            this.comboBoxDateBits.Name = "comboBoxDateBits";
            // 
            // textBoxDialupFileName
            // 
            resources.ApplyResources(this.textBoxDialupFileName, "textBoxDialupFileName");
            this.textBoxDialupFileName.Name = "textBoxDialupFileName";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // textBoxDialupTelephone
            // 
            resources.ApplyResources(this.textBoxDialupTelephone, "textBoxDialupTelephone");
            this.textBoxDialupTelephone.Name = "textBoxDialupTelephone";
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            // 
            // comboBoxStopBits
            // 
            resources.ApplyResources(this.comboBoxStopBits, "comboBoxStopBits");
            this.comboBoxStopBits.FormattingEnabled = true;
            this.comboBoxStopBits.Name = "comboBoxStopBits";
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // comboBoxCompression
            // 
            resources.ApplyResources(this.comboBoxCompression, "comboBoxCompression");
            this.comboBoxCompression.FormattingEnabled = true;
            this.comboBoxCompression.Name = "comboBoxCompression";
            // 
            // comboBoxParity
            // 
            resources.ApplyResources(this.comboBoxParity, "comboBoxParity");
            this.comboBoxParity.FormattingEnabled = true;
            this.comboBoxParity.Name = "comboBoxParity";
            // 
            // panelNetwork
            // 
            this.panelNetwork.Controls.Add(this.tableLayoutPanel7);
            resources.ApplyResources(this.panelNetwork, "panelNetwork");
            this.panelNetwork.Name = "panelNetwork";
            // 
            // tableLayoutPanel7
            // 
            resources.ApplyResources(this.tableLayoutPanel7, "tableLayoutPanel7");
            this.tableLayoutPanel7.Controls.Add(this.navigatorNetworkResourceName, 2, 1);
            this.tableLayoutPanel7.Controls.Add(this.labelNetworkResourceName, 0, 1);
            this.tableLayoutPanel7.Controls.Add(this.textBoxNetworkResourceName, 1, 1);
            this.tableLayoutPanel7.Name = "tableLayoutPanel7";
            // 
            // navigatorNetworkResourceName
            // 
            this.navigatorNetworkResourceName.BindingDataSource = null;
            this.navigatorNetworkResourceName.DeleteEnabled = false;
            resources.ApplyResources(this.navigatorNetworkResourceName, "navigatorNetworkResourceName");
            this.navigatorNetworkResourceName.Name = "navigatorNetworkResourceName";
            this.navigatorNetworkResourceName.Position = -1;
            this.navigatorNetworkResourceName.TabStop = false;
            // 
            // labelNetworkResourceName
            // 
            resources.ApplyResources(this.labelNetworkResourceName, "labelNetworkResourceName");
            this.labelNetworkResourceName.Name = "labelNetworkResourceName";
            // 
            // textBoxNetworkResourceName
            // 
            resources.ApplyResources(this.textBoxNetworkResourceName, "textBoxNetworkResourceName");
            this.textBoxNetworkResourceName.Name = "textBoxNetworkResourceName";
            // 
            // navigatorDigitalForm
            // 
            this.navigatorDigitalForm.BindingDataSource = null;
            this.navigatorDigitalForm.DeleteEnabled = false;
            resources.ApplyResources(this.navigatorDigitalForm, "navigatorDigitalForm");
            this.navigatorDigitalForm.Name = "navigatorDigitalForm";
            this.navigatorDigitalForm.Position = -1;
            this.navigatorDigitalForm.TabStop = false;
            // 
            // _mainPanelNonDigital
            // 
            this._mainPanelNonDigital.Controls.Add(this.splitContainerDetail);
            resources.ApplyResources(this._mainPanelNonDigital, "_mainPanelNonDigital");
            this._mainPanelNonDigital.Name = "_mainPanelNonDigital";
            // 
            // splitContainerDetail
            // 
            resources.ApplyResources(this.splitContainerDetail, "splitContainerDetail");
            this.splitContainerDetail.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitContainerDetail.Name = "splitContainerDetail";
            // 
            // splitContainerDetail.Panel1
            // 
            this.splitContainerDetail.Panel1.Controls.Add(this.tableLayoutPanel18);
            // 
            // splitContainerDetail.Panel2
            // 
            this.splitContainerDetail.Panel2.Controls.Add(this.textBoxNondigitalForm);
            this.splitContainerDetail.TabStop = false;
            // 
            // labelLine
            // 
            resources.ApplyResources(this.labelLine, "labelLine");
            this.labelLine.BackColor = System.Drawing.SystemColors.ControlDark;
            this.labelLine.MaximumSize = new System.Drawing.Size(0, 1);
            this.labelLine.Name = "labelLine";
            // 
            // labelType
            // 
            resources.ApplyResources(this.labelType, "labelType");
            this.labelType.Name = "labelType";
            // 
            // tableLayoutPanel3
            // 
            resources.ApplyResources(this.tableLayoutPanel3, "tableLayoutPanel3");
            this.tableLayoutPanel3.Controls.Add(this.labelOrderingInstructions, 0, 0);
            this.tableLayoutPanel3.Controls.Add(this.textBoxOrderingInstructions, 1, 0);
            this.tableLayoutPanel3.Controls.Add(this.labelFees, 0, 1);
            this.tableLayoutPanel3.Controls.Add(this.textBoxFees, 1, 1);
            this.tableLayoutPanel3.Controls.Add(this.labelTurearound, 0, 2);
            this.tableLayoutPanel3.Controls.Add(this.textBoxTurnaround, 1, 2);
            this.tableLayoutPanel3.Name = "tableLayoutPanel3";
            // 
            // _groupStandardOrderProcess
            // 
            this._groupStandardOrderProcess.Controls.Add(this.tableLayoutPanel2);
            resources.ApplyResources(this._groupStandardOrderProcess, "_groupStandardOrderProcess");
            this._groupStandardOrderProcess.Name = "_groupStandardOrderProcess";
            // 
            // tableLayoutPanel2
            // 
            resources.ApplyResources(this.tableLayoutPanel2, "tableLayoutPanel2");
            this.tableLayoutPanel2.Controls.Add(this.radioButtonDigitalForm, 0, 1);
            this.tableLayoutPanel2.Controls.Add(this.radioButtonNondigitalForm, 0, 0);
            this.tableLayoutPanel2.Controls.Add(this._mainPanel, 0, 2);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            // 
            // _mainPanel
            // 
            resources.ApplyResources(this._mainPanel, "_mainPanel");
            this._mainPanel.Name = "_mainPanel";
            // 
            // _groupGeneralInfo
            // 
            this._groupGeneralInfo.Controls.Add(this.tableLayoutPanel3);
            resources.ApplyResources(this._groupGeneralInfo, "_groupGeneralInfo");
            this._groupGeneralInfo.Name = "_groupGeneralInfo";
            // 
            // _etcContainer
            // 
            resources.ApplyResources(this._etcContainer, "_etcContainer");
            this._etcContainer.Name = "_etcContainer";
            // 
            // _mainPanelDigital
            // 
            this._mainPanelDigital.Controls.Add(this.splitContainerDigital);
            resources.ApplyResources(this._mainPanelDigital, "_mainPanelDigital");
            this._mainPanelDigital.Name = "_mainPanelDigital";
            // 
            // splitContainerDigital
            // 
            resources.ApplyResources(this.splitContainerDigital, "splitContainerDigital");
            this.splitContainerDigital.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitContainerDigital.Name = "splitContainerDigital";
            // 
            // splitContainerDigital.Panel1
            // 
            this.splitContainerDigital.Panel1.Controls.Add(this.tableLayoutPanel1);
            // 
            // splitContainerDigital.Panel2
            // 
            this.splitContainerDigital.Panel2.Controls.Add(this.tabControlDigitalForm);
            this.splitContainerDigital.TabStop = false;
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.labelLine, 2, 0);
            this.tableLayoutPanel1.Controls.Add(this.labelType, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.navigatorDigitalForm, 1, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // label16
            // 
            resources.ApplyResources(this.label16, "label16");
            this.label16.Name = "label16";
            // 
            // tableLayoutPanel18
            // 
            resources.ApplyResources(this.tableLayoutPanel18, "tableLayoutPanel18");
            this.tableLayoutPanel18.Controls.Add(this.label17, 2, 0);
            this.tableLayoutPanel18.Controls.Add(this.label9, 0, 0);
            this.tableLayoutPanel18.Name = "tableLayoutPanel18";
            // 
            // label17
            // 
            resources.ApplyResources(this.label17, "label17");
            this.label17.BackColor = System.Drawing.SystemColors.ControlDark;
            this.label17.MaximumSize = new System.Drawing.Size(0, 1);
            this.label17.Name = "label17";
            // 
            // label9
            // 
            resources.ApplyResources(this.label9, "label9");
            this.label9.Name = "label9";
            // 
            // FGDCStandardOrderProcessPanel
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panelDialupInstruction);
            this.Controls.Add(this._mainPanelDigital);
            this.Controls.Add(this.panelNetwork);
            this.Controls.Add(this._etcContainer);
            this.Controls.Add(this._groupGeneralInfo);
            this.Controls.Add(this._mainPanelNonDigital);
            this.Controls.Add(this._groupStandardOrderProcess);
            this.Name = "FGDCStandardOrderProcessPanel";
            this.tabControlDigitalForm.ResumeLayout(false);
            this.tabPageDigitalTransferInfo.ResumeLayout(false);
            this.tableLayoutPanel4.ResumeLayout(false);
            this.tableLayoutPanel4.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.panel4.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.tabPageOnlineOption.ResumeLayout(false);
            this.groupBoxOnlineCollection.ResumeLayout(false);
            this.tableLayoutPanel11.ResumeLayout(false);
            this.groupBoxComputerContact.ResumeLayout(false);
            this.tableLayoutPanelCOmputerContactInfor.ResumeLayout(false);
            this.tableLayoutPanel6.ResumeLayout(false);
            this.tableLayoutPanel6.PerformLayout();
            this.tableLayoutPanel9.ResumeLayout(false);
            this.tableLayoutPanel9.PerformLayout();
            this.tableLayoutPanel10.ResumeLayout(false);
            this.tableLayoutPanel10.PerformLayout();
            this.tabPageOfflineOption.ResumeLayout(false);
            this.groupBoxOfflineCollection.ResumeLayout(false);
            this.tableLayoutPanel12.ResumeLayout(false);
            this.tableLayoutPanel13.ResumeLayout(false);
            this.tableLayoutPanel13.PerformLayout();
            this.groupBox1.ResumeLayout(false);
            this.tableLayoutPanel14.ResumeLayout(false);
            this.tableLayoutPanel14.PerformLayout();
            this.tableLayoutPanel15.ResumeLayout(false);
            this.tableLayoutPanel16.ResumeLayout(false);
            this.tableLayoutPanel16.PerformLayout();
            this.tableLayoutPanel17.ResumeLayout(false);
            this.tableLayoutPanel17.PerformLayout();
            this.panelDialupInstruction.ResumeLayout(false);
            this.tableLayoutPanel8.ResumeLayout(false);
            this.tableLayoutPanel8.PerformLayout();
            this.panelNetwork.ResumeLayout(false);
            this.tableLayoutPanel7.ResumeLayout(false);
            this.tableLayoutPanel7.PerformLayout();
            this._mainPanelNonDigital.ResumeLayout(false);
            this.splitContainerDetail.Panel1.ResumeLayout(false);
            this.splitContainerDetail.Panel2.ResumeLayout(false);
            this.splitContainerDetail.Panel2.PerformLayout();
            this.splitContainerDetail.ResumeLayout(false);
            this.tableLayoutPanel3.ResumeLayout(false);
            this.tableLayoutPanel3.PerformLayout();
            this._groupStandardOrderProcess.ResumeLayout(false);
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel2.PerformLayout();
            this._groupGeneralInfo.ResumeLayout(false);
            this._mainPanelDigital.ResumeLayout(false);
            this.splitContainerDigital.Panel1.ResumeLayout(false);
            this.splitContainerDigital.Panel2.ResumeLayout(false);
            this.splitContainerDigital.ResumeLayout(false);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.tableLayoutPanel18.ResumeLayout(false);
            this.tableLayoutPanel18.PerformLayout();
            this.ResumeLayout(false);

		}

		#endregion

        #region Controls

        private RadioButton radioButtonNondigitalForm;
        private RadioButton radioButtonDigitalForm;
        private Label labelOrderingInstructions;
        private TextBox textBoxOrderingInstructions;
        private Label labelFees;
        private Label labelTurearound;
        private TextBox textBoxFees;
        private TextBox textBoxTurnaround;
        private TextBox textBoxNondigitalForm;
        private TabControl tabControlDigitalForm;
        private TabPage tabPageDigitalTransferInfo;
        private TabPage tabPageOnlineOption;
        private TabPage tabPageOfflineOption;
        private Label labelFormatName;
        private ComboBox comboBoxFormatName;
        private Label labelFormatVersion;
        private Label labelSpecification;
        private Label labelTransferSize;
        private TextBox textBoxSpecification;
        private RadioButton radioButtonDate;
        private RadioButton radioButtonNumber;
        private TextBox textBoxFileDecompressionTechnique;
        private TextBox textBoxInformationContact;
        private Label labelFileDecompressionTechnique;
        private Label labelInformationContact;
        private TextBox textBoxOnlineComputerOperatingSystem;
        private TextBox textBoxAccessInstructions;
        private Label labelOnlineComputerOperatingSystem;
        private Label labelAccessInstructions;
        private PopupNavigator navigatorNetworkResourceName;
        private TextBox textBoxNetworkResourceName;
        private Label labelNetworkResourceName;
        private RadioButton radioButtonDialupInstructions;
        private RadioButton radioButtonNetworkAddress;
        private Label label1;
        private ComboBox comboBoxStopBits;
        private ComboBox comboBoxDateBits;
        private Label label4;
        private Label label3;
        private TextBox textBoxHighestBPS;
        private TextBox textBoxLowestBPS;
        private Label label2;
        private ComboBox comboBoxCompression;
        private ComboBox comboBoxParity;
        private Label label6;
        private Label label5;
        private Label label8;
        private Label label7;
        private TextBox textBoxDialupFileName;
        private TextBox textBoxDialupTelephone;
        private Autodesk.Map.Metadata.Common.UI.PopupNavigator navigatorComputerContact;
        private PopupNavigator navigatorDialupFileName;
        private PopupNavigator navigatorDialupTelephone;
        private Label label13;
        private TextBox textBoxRecordingDensityUnits;
        private PopupNavigator navigatorRecordingDensity;
        private Label label12;
        private ComboBox comboBoxOfflineMedia;
        private Label label11;
        private Label label10;
        private TextBox textBoxCompatibilityInformation;
        private Label label14;
        private PopupNavigator navigatorRecordingFormat;
        private TextBox textBoxRecordingFormat;
        private PopupNavigator navigatorOfflineTransfer;
        private PopupNavigator navigatorOnlineTransfer;
        private TextBox textBoxFormatVersion;
        private GroupBox groupBoxComputerContact;
        private PopupNavigator navigatorDigitalForm;
        private System.Windows.Forms.Panel panelDialupInstruction;
        private System.Windows.Forms.Panel panelNetwork;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel3;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel4;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelCOmputerContactInfor;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel6;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel7;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel8;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel9;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel10;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel11;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel12;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel13;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel14;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel15;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel16;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel17;
        private GroupBox groupBoxOnlineCollection;
        private GroupBox groupBoxOfflineCollection;
        private TextBox textBoxTransferSize;
        private TextBox textBoxRecordingDensity;
        private System.Windows.Forms.Panel _groupStandardOrderProcess;
        private System.Windows.Forms.Panel _groupGeneralInfo;
        private System.Windows.Forms.Panel _mainPanelNonDigital;

        private ExpandableTabControl _etcContainer;
        private System.Windows.Forms.SplitContainer splitContainerDetail;
        private System.Windows.Forms.Label labelType;
        private System.Windows.Forms.Label labelLine;
        private System.Windows.Forms.Panel _mainPanelDigital;
        private System.Windows.Forms.SplitContainer splitContainerDigital;
        private System.Windows.Forms.Label label16;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
        private System.Windows.Forms.Panel _mainPanel;

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel18;
        private System.Windows.Forms.Label label17;
        private System.Windows.Forms.Label label9;

        #endregion
		#region Event
        public event MetadataElementSelectedHanlder MetadataElementSelected;
        #endregion
    }
}
