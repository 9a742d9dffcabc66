namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
	partial class FGDCCitationinfoPanel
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

		#region Component Designer generated code

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FGDCCitationinfoPanel));
			this.textBoxOtherDetails = new System.Windows.Forms.TextBox();
			this.labelOtherDetails = new System.Windows.Forms.Label();
			this.comboBoxGeospatil = new System.Windows.Forms.ComboBox();
			this.labelGeospatial = new System.Windows.Forms.Label();
			this.textBoxEdition = new System.Windows.Forms.TextBox();
			this.labelEdition = new System.Windows.Forms.Label();
			this.comboBoxPubTime = new System.Windows.Forms.ComboBox();
			this.comboBoxPubDate = new System.Windows.Forms.ComboBox();
			this.labelPubDate = new System.Windows.Forms.Label();
			this.labelPubTime = new System.Windows.Forms.Label();
			this.textBoxTitle = new System.Windows.Forms.TextBox();
			this.labelTitle = new System.Windows.Forms.Label();
			this.textBoxOriginator = new System.Windows.Forms.TextBox();
			this.textBoxOnlineLink = new System.Windows.Forms.TextBox();
			this.buttonLargerWorkCitation = new System.Windows.Forms.Button();
			this.labelLargerWorkCitation = new System.Windows.Forms.Label();
			this.tableLayoutPanel8 = new System.Windows.Forms.TableLayoutPanel();
			this.textBoxPublisher = new System.Windows.Forms.TextBox();
			this.labelPubPlace = new System.Windows.Forms.Label();
			this.labelPublisher = new System.Windows.Forms.Label();
			this.textBoxPubPlace = new System.Windows.Forms.TextBox();
			this.tableLayoutPanel6 = new System.Windows.Forms.TableLayoutPanel();
			this.labelIssueIdentification = new System.Windows.Forms.Label();
			this.textBoxIssueIdentification = new System.Windows.Forms.TextBox();
			this.labelSeriesName = new System.Windows.Forms.Label();
			this.textBoxSeriesName = new System.Windows.Forms.TextBox();
			this.label1 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.textBoxLagerWorkCitation = new System.Windows.Forms.TextBox();
			this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
			this.navigatorOriginator = new Autodesk.Map.Metadata.Common.UI.PopupNavigator();
			this.navigatorOnlineLink = new Autodesk.Map.Metadata.Common.UI.PopupNavigator();
			this._groupGeneralInfomation = new System.Windows.Forms.Panel();
			this._groupSeriesInformation = new System.Windows.Forms.Panel();
			this._groupPublicationInformation = new System.Windows.Forms.Panel();
			this._groupLargeWorkCitation = new System.Windows.Forms.Panel();
			this.tableLayoutPanel10 = new System.Windows.Forms.TableLayoutPanel();
			this._etcContainer = new Autodesk.Map.Metadata.Common.UI.ExpandableTabControl();
			this.expandableTabControl1 = new Autodesk.Map.Metadata.Common.UI.ExpandableTabControl();
			this.tableLayoutPanel8.SuspendLayout();
			this.tableLayoutPanel6.SuspendLayout();
			this.tableLayoutPanel2.SuspendLayout();
			this._groupGeneralInfomation.SuspendLayout();
			this._groupSeriesInformation.SuspendLayout();
			this._groupPublicationInformation.SuspendLayout();
			this._groupLargeWorkCitation.SuspendLayout();
			this.tableLayoutPanel10.SuspendLayout();
			this.SuspendLayout();
			// 
			// textBoxOtherDetails
			// 
			this.tableLayoutPanel2.SetColumnSpan(this.textBoxOtherDetails, 2);
			resources.ApplyResources(this.textBoxOtherDetails, "textBoxOtherDetails");
			this.textBoxOtherDetails.Name = "textBoxOtherDetails";
			// 
			// labelOtherDetails
			// 
			resources.ApplyResources(this.labelOtherDetails, "labelOtherDetails");
			this.tableLayoutPanel2.SetColumnSpan(this.labelOtherDetails, 2);
			this.labelOtherDetails.Name = "labelOtherDetails";
			// 
			// comboBoxGeospatil
			// 
			resources.ApplyResources(this.comboBoxGeospatil, "comboBoxGeospatil");
			this.tableLayoutPanel2.SetColumnSpan(this.comboBoxGeospatil, 2);
			this.comboBoxGeospatil.FormattingEnabled = true;
			this.comboBoxGeospatil.Name = "comboBoxGeospatil";
			// 
			// labelGeospatial
			// 
			resources.ApplyResources(this.labelGeospatial, "labelGeospatial");
			this.tableLayoutPanel2.SetColumnSpan(this.labelGeospatial, 2);
			this.labelGeospatial.Name = "labelGeospatial";
			// 
			// textBoxEdition
			// 
			resources.ApplyResources(this.textBoxEdition, "textBoxEdition");
			this.textBoxEdition.Name = "textBoxEdition";
			// 
			// labelEdition
			// 
			resources.ApplyResources(this.labelEdition, "labelEdition");
			this.labelEdition.Name = "labelEdition";
			// 
			// comboBoxPubTime
			// 
			resources.ApplyResources(this.comboBoxPubTime, "comboBoxPubTime");
			this.comboBoxPubTime.FormattingEnabled = true;
			this.comboBoxPubTime.Name = "comboBoxPubTime";
			// 
			// comboBoxPubDate
			// 
			resources.ApplyResources(this.comboBoxPubDate, "comboBoxPubDate");
			this.comboBoxPubDate.FormattingEnabled = true;
			this.comboBoxPubDate.Name = "comboBoxPubDate";
			// 
			// labelPubDate
			// 
			resources.ApplyResources(this.labelPubDate, "labelPubDate");
			this.labelPubDate.Name = "labelPubDate";
			// 
			// labelPubTime
			// 
			resources.ApplyResources(this.labelPubTime, "labelPubTime");
			this.labelPubTime.Name = "labelPubTime";
			// 
			// textBoxTitle
			// 
			resources.ApplyResources(this.textBoxTitle, "textBoxTitle");
			this.textBoxTitle.Name = "textBoxTitle";
			// 
			// labelTitle
			// 
			resources.ApplyResources(this.labelTitle, "labelTitle");
			this.labelTitle.Name = "labelTitle";
			// 
			// textBoxOriginator
			// 
			resources.ApplyResources(this.textBoxOriginator, "textBoxOriginator");
			this.textBoxOriginator.Name = "textBoxOriginator";
			// 
			// textBoxOnlineLink
			// 
			resources.ApplyResources(this.textBoxOnlineLink, "textBoxOnlineLink");
			this.tableLayoutPanel2.SetColumnSpan(this.textBoxOnlineLink, 2);
			this.textBoxOnlineLink.Name = "textBoxOnlineLink";
			// 
			// buttonLargerWorkCitation
			// 
			resources.ApplyResources(this.buttonLargerWorkCitation, "buttonLargerWorkCitation");
			this.buttonLargerWorkCitation.Name = "buttonLargerWorkCitation";
			this.buttonLargerWorkCitation.UseVisualStyleBackColor = true;
			// 
			// labelLargerWorkCitation
			// 
			resources.ApplyResources(this.labelLargerWorkCitation, "labelLargerWorkCitation");
			this.labelLargerWorkCitation.Name = "labelLargerWorkCitation";
			// 
			// tableLayoutPanel8
			// 
			resources.ApplyResources(this.tableLayoutPanel8, "tableLayoutPanel8");
			this.tableLayoutPanel8.Controls.Add(this.textBoxPublisher, 1, 1);
			this.tableLayoutPanel8.Controls.Add(this.labelPubPlace, 0, 0);
			this.tableLayoutPanel8.Controls.Add(this.labelPublisher, 0, 1);
			this.tableLayoutPanel8.Controls.Add(this.textBoxPubPlace, 1, 0);
			this.tableLayoutPanel8.Name = "tableLayoutPanel8";
			// 
			// textBoxPublisher
			// 
			resources.ApplyResources(this.textBoxPublisher, "textBoxPublisher");
			this.textBoxPublisher.Name = "textBoxPublisher";
			// 
			// labelPubPlace
			// 
			resources.ApplyResources(this.labelPubPlace, "labelPubPlace");
			this.labelPubPlace.Name = "labelPubPlace";
			// 
			// labelPublisher
			// 
			resources.ApplyResources(this.labelPublisher, "labelPublisher");
			this.labelPublisher.Name = "labelPublisher";
			// 
			// textBoxPubPlace
			// 
			resources.ApplyResources(this.textBoxPubPlace, "textBoxPubPlace");
			this.textBoxPubPlace.Name = "textBoxPubPlace";
			// 
			// tableLayoutPanel6
			// 
			resources.ApplyResources(this.tableLayoutPanel6, "tableLayoutPanel6");
			this.tableLayoutPanel6.Controls.Add(this.labelIssueIdentification, 0, 1);
			this.tableLayoutPanel6.Controls.Add(this.textBoxIssueIdentification, 1, 1);
			this.tableLayoutPanel6.Controls.Add(this.labelSeriesName, 0, 0);
			this.tableLayoutPanel6.Controls.Add(this.textBoxSeriesName, 1, 0);
			this.tableLayoutPanel6.Name = "tableLayoutPanel6";
			// 
			// labelIssueIdentification
			// 
			resources.ApplyResources(this.labelIssueIdentification, "labelIssueIdentification");
			this.labelIssueIdentification.Name = "labelIssueIdentification";
			// 
			// textBoxIssueIdentification
			// 
			resources.ApplyResources(this.textBoxIssueIdentification, "textBoxIssueIdentification");
			this.textBoxIssueIdentification.Name = "textBoxIssueIdentification";
			// 
			// labelSeriesName
			// 
			resources.ApplyResources(this.labelSeriesName, "labelSeriesName");
			this.labelSeriesName.Name = "labelSeriesName";
			// 
			// textBoxSeriesName
			// 
			resources.ApplyResources(this.textBoxSeriesName, "textBoxSeriesName");
			this.textBoxSeriesName.Name = "textBoxSeriesName";
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// label3
			// 
			resources.ApplyResources(this.label3, "label3");
			this.tableLayoutPanel2.SetColumnSpan(this.label3, 2);
			this.label3.Name = "label3";
			// 
			// textBoxLagerWorkCitation
			// 
			resources.ApplyResources(this.textBoxLagerWorkCitation, "textBoxLagerWorkCitation");
			this.textBoxLagerWorkCitation.Name = "textBoxLagerWorkCitation";
			// 
			// tableLayoutPanel2
			// 
			resources.ApplyResources(this.tableLayoutPanel2, "tableLayoutPanel2");
			this.tableLayoutPanel2.Controls.Add(this.labelTitle, 0, 0);
			this.tableLayoutPanel2.Controls.Add(this.textBoxOnlineLink, 0, 10);
			this.tableLayoutPanel2.Controls.Add(this.labelGeospatial, 0, 5);
			this.tableLayoutPanel2.Controls.Add(this.label3, 0, 9);
			this.tableLayoutPanel2.Controls.Add(this.textBoxOtherDetails, 0, 8);
			this.tableLayoutPanel2.Controls.Add(this.labelOtherDetails, 0, 7);
			this.tableLayoutPanel2.Controls.Add(this.navigatorOriginator, 2, 1);
			this.tableLayoutPanel2.Controls.Add(this.label1, 0, 1);
			this.tableLayoutPanel2.Controls.Add(this.textBoxTitle, 1, 0);
			this.tableLayoutPanel2.Controls.Add(this.textBoxOriginator, 1, 1);
			this.tableLayoutPanel2.Controls.Add(this.labelPubDate, 0, 2);
			this.tableLayoutPanel2.Controls.Add(this.comboBoxPubDate, 1, 2);
			this.tableLayoutPanel2.Controls.Add(this.labelPubTime, 0, 3);
			this.tableLayoutPanel2.Controls.Add(this.comboBoxPubTime, 1, 3);
			this.tableLayoutPanel2.Controls.Add(this.labelEdition, 0, 4);
			this.tableLayoutPanel2.Controls.Add(this.textBoxEdition, 1, 4);
			this.tableLayoutPanel2.Controls.Add(this.comboBoxGeospatil, 0, 6);
			this.tableLayoutPanel2.Controls.Add(this.navigatorOnlineLink, 2, 10);
			this.tableLayoutPanel2.Name = "tableLayoutPanel2";
			// 
			// navigatorOriginator
			// 
			this.navigatorOriginator.BindingDataSource = null;
			this.navigatorOriginator.DeleteEnabled = false;
			resources.ApplyResources(this.navigatorOriginator, "navigatorOriginator");
			this.navigatorOriginator.Name = "navigatorOriginator";
			this.navigatorOriginator.Position = -1;
			this.navigatorOriginator.TabStop = false;
			// 
			// navigatorOnlineLink
			// 
			this.navigatorOnlineLink.BindingDataSource = null;
			this.navigatorOnlineLink.DeleteEnabled = false;
			resources.ApplyResources(this.navigatorOnlineLink, "navigatorOnlineLink");
			this.navigatorOnlineLink.Name = "navigatorOnlineLink";
			this.navigatorOnlineLink.Position = -1;
			this.navigatorOnlineLink.TabStop = false;
			// 
			// _groupGeneralInfomation
			// 
			this._groupGeneralInfomation.Controls.Add(this.tableLayoutPanel2);
			resources.ApplyResources(this._groupGeneralInfomation, "_groupGeneralInfomation");
			this._groupGeneralInfomation.Name = "_groupGeneralInfomation";
			// 
			// _groupSeriesInformation
			// 
			this._groupSeriesInformation.Controls.Add(this.tableLayoutPanel6);
			resources.ApplyResources(this._groupSeriesInformation, "_groupSeriesInformation");
			this._groupSeriesInformation.Name = "_groupSeriesInformation";
			// 
			// _groupPublicationInformation
			// 
			this._groupPublicationInformation.Controls.Add(this.tableLayoutPanel8);
			resources.ApplyResources(this._groupPublicationInformation, "_groupPublicationInformation");
			this._groupPublicationInformation.Name = "_groupPublicationInformation";
			// 
			// _groupLargeWorkCitation
			// 
			this._groupLargeWorkCitation.Controls.Add(this.tableLayoutPanel10);
			resources.ApplyResources(this._groupLargeWorkCitation, "_groupLargeWorkCitation");
			this._groupLargeWorkCitation.Name = "_groupLargeWorkCitation";
			// 
			// tableLayoutPanel10
			// 
			resources.ApplyResources(this.tableLayoutPanel10, "tableLayoutPanel10");
			this.tableLayoutPanel10.Controls.Add(this.buttonLargerWorkCitation, 2, 0);
			this.tableLayoutPanel10.Controls.Add(this.textBoxLagerWorkCitation, 1, 0);
			this.tableLayoutPanel10.Controls.Add(this.labelLargerWorkCitation, 0, 0);
			this.tableLayoutPanel10.Name = "tableLayoutPanel10";
			// 
			// _etcContainer
			// 
			resources.ApplyResources(this._etcContainer, "_etcContainer");
			this._etcContainer.Name = "_etcContainer";
			// 
			// expandableTabControl1
			// 
			resources.ApplyResources(this.expandableTabControl1, "expandableTabControl1");
			this.expandableTabControl1.Name = "expandableTabControl1";
			// 
			// FGDCCitationinfoPanel
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this._etcContainer);
			this.Controls.Add(this._groupLargeWorkCitation);
			this.Controls.Add(this._groupPublicationInformation);
			this.Controls.Add(this._groupSeriesInformation);
			this.Controls.Add(this._groupGeneralInfomation);
			this.Name = "FGDCCitationinfoPanel";
			this.tableLayoutPanel8.ResumeLayout(false);
			this.tableLayoutPanel8.PerformLayout();
			this.tableLayoutPanel6.ResumeLayout(false);
			this.tableLayoutPanel6.PerformLayout();
			this.tableLayoutPanel2.ResumeLayout(false);
			this.tableLayoutPanel2.PerformLayout();
			this._groupGeneralInfomation.ResumeLayout(false);
			this._groupSeriesInformation.ResumeLayout(false);
			this._groupPublicationInformation.ResumeLayout(false);
			this._groupLargeWorkCitation.ResumeLayout(false);
			this.tableLayoutPanel10.ResumeLayout(false);
			this.tableLayoutPanel10.PerformLayout();
			this.ResumeLayout(false);

		}

		#endregion

		private System.Windows.Forms.TextBox textBoxTitle;
		private System.Windows.Forms.Label labelTitle;
		private System.Windows.Forms.TextBox textBoxOriginator;
		private Autodesk.Map.Metadata.Common.UI.PopupNavigator navigatorOriginator;
		private System.Windows.Forms.ComboBox comboBoxPubDate;
		private System.Windows.Forms.Label labelPubDate;
		private System.Windows.Forms.Label labelPubTime;
		private System.Windows.Forms.ComboBox comboBoxGeospatil;
		private System.Windows.Forms.Label labelGeospatial;
		private System.Windows.Forms.TextBox textBoxEdition;
		private System.Windows.Forms.Label labelEdition;
		private System.Windows.Forms.ComboBox comboBoxPubTime;
		private System.Windows.Forms.Label labelOtherDetails;
		private System.Windows.Forms.TextBox textBoxOtherDetails;
		private Autodesk.Map.Metadata.Common.UI.PopupNavigator navigatorOnlineLink;
		private System.Windows.Forms.TextBox textBoxOnlineLink;
		private System.Windows.Forms.Label labelIssueIdentification;
		private System.Windows.Forms.Label labelSeriesName;
		private System.Windows.Forms.TextBox textBoxIssueIdentification;
		private System.Windows.Forms.TextBox textBoxSeriesName;
		private System.Windows.Forms.TextBox textBoxPublisher;
		private System.Windows.Forms.TextBox textBoxPubPlace;
		private System.Windows.Forms.Label labelPublisher;
		private System.Windows.Forms.Label labelPubPlace;
		private System.Windows.Forms.Button buttonLargerWorkCitation;
		private System.Windows.Forms.Label labelLargerWorkCitation;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.TextBox textBoxLagerWorkCitation;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanel6;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanel8;
		private System.Windows.Forms.Panel _groupGeneralInfomation;
		private System.Windows.Forms.Panel _groupSeriesInformation;
		private System.Windows.Forms.Panel _groupPublicationInformation;
		private System.Windows.Forms.Panel _groupLargeWorkCitation;
		private System.Windows.Forms.TableLayoutPanel tableLayoutPanel10;
		private Autodesk.Map.Metadata.Common.UI.ExpandableTabControl _etcContainer;
		private Autodesk.Map.Metadata.Common.UI.ExpandableTabControl expandableTabControl1;
	}
}
