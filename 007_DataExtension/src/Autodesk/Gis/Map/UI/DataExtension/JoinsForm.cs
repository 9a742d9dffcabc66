/*
 * Runs a dialog that builds or edits a join from a fixed primary feature class or table to a
 * secondary table picked in a tree, matched through key-column pairs in a grid, plus a join type
 * and a relationship. The caller constructs the form and then calls exactly one of
 * InitializeToDefine, InitializeToAppend or InitializeToEdit, each of which stores the primary and
 * secondary names and the native extension pointer in fields and ends by clearing the
 * pending-change flag. Every user action (grid edits, row-count changes, radio and image clicks)
 * sets that flag and goes through EnableDisableControls or UpdateImages. Those two methods keep
 * the OK button, the option buttons and their pictures in step with the current choices.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Autodesk.Gis.GeoSpatialPlatform.UI;
using Autodesk.Gis.GeoSpatialPlatform.Connection;
using Autodesk.Gis.Map;
using Autodesk.Gis.Map.Utilities;
using Autodesk.Gis.Map.ExtensionData;
using Autodesk.Gis.Map.ObjectData;
using Autodesk.Gis.Map.Core;
using Autodesk.Gis.Map.UI.DataExtension;
using Autodesk.Gis.Map.UI;

namespace Autodesk.Gis.Map.UI.DataExtension
{
	public partial class JoinsForm : System.Windows.Forms.Form
	{
		/// <summary>
		/// Fixed side of the join; EnableDisableControls reads its feature source to decide whether
		/// editing is allowed.
		/// </summary>
		private Autodesk.Gis.Map.DataTableDataName			PrimaryTableName;
		/// <summary>
		/// Stays null until a secondary table is known, and while null EnableDisableControls keeps
		/// OK, the grid and all four option buttons disabled.
		/// </summary>
		private Autodesk.Gis.Map.DataTableDataName			SecondaryTableName;
		private System.String							    JoinName;
		private System.String								LayerHandler;

		private System.Windows.Forms.Button				btnCancel;
		private System.Windows.Forms.Button				btnHelp;
		private System.Windows.Forms.Button				btnOK;

		private System.Windows.Forms.GroupBox				JoinTypeGroupBox;
		private System.Windows.Forms.RadioButton			InnerJoinRadioButton;
		private System.Windows.Forms.RadioButton			LeftOuterJoinRadioButton;
		private System.Windows.Forms.Label					PrimaryTableLabel;
		private System.Windows.Forms.Label					SecondaryTableLabel;

		private System.Windows.Forms.Label					LeftOuterLabel;
		private System.Windows.Forms.Label					InnerJoinLabel;

		private System.Windows.Forms.PictureBox				InnerJoinImage;
		private System.Windows.Forms.PictureBox				LeftOuterImage;
		private Autodesk.Gis.GeoSpatialPlatform.UI.JoinSecondaryKeyComboBoxGrid	JoinSecondaryKeyComboBoxGrid;
		private System.Windows.Forms.Label					PrimaryColumnsLabel;
		private System.Windows.Forms.Label					SecondaryColumnsLabel;

		private DataNameComboBoxTree						SecondaryDataTableComboBoxTree;

		/// <summary>
		/// Native pointer to the extension being changed, either passed in by the caller or
		/// returned by StaticFunctions when defining with a named extension.
		/// </summary>
		unsafe MdfModel.Extension*                          pExtension = null;
        /// <summary>
        /// True when the dialog builds a new join; InitializeToEdit sets it false once existing key
        /// pairs are found.
        /// </summary>
        private bool                                        CreateJoin = false;
		/// <summary>
		/// Set by every user-change handler; each Initialize method clears it at the end because
		/// setting radio buttons in code also fires CheckedChanged and would otherwise mark the
		/// dialog as changed.
		/// </summary>
		private bool										m_bChangeRequiringConfirm = false;
		private bool										m_bRequiresCommit = false;
		private bool										m_bJustCommitExtension = false;
        private System.Windows.Forms.GroupBox RelationshipGroupBox;
        private System.Windows.Forms.PictureBox OneToManyImage;
        private System.Windows.Forms.PictureBox OneToOneImage;
        private System.Windows.Forms.Label OneToManyLabel;
        private System.Windows.Forms.Label OneToOneLabel;
        private System.Windows.Forms.RadioButton OneToManyRadioButton;
        private System.Windows.Forms.RadioButton OneToOneRadioButton;
        private System.Windows.Forms.Label LabelPrimaryTable;
        private System.Windows.Forms.TextBox PrimaryTableEditControl;
        private System.Windows.Forms.LinkLabel LearnMoreLinkLabel;
        private System.ComponentModel.Container components;

        public unsafe JoinsForm()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

            // The link stays hidden, so its click handler is reachable only if something shows it
            // again.
            LearnMoreLinkLabel.Visible = false;

			HelpRequested += new System.Windows.Forms.HelpEventHandler(JoinsForm_HelpRequested);
			//
			// Get image from resource
			//
			JoinSecondaryKeyComboBoxGrid.KeyImage = (Image)Resource.Bitmap("KeyField");

			//
			//Populate the data name combo tree
			//
			SecondaryDataTableComboBoxTree.InitializeTree();
			SecondaryDataTableComboBoxTree.SetImageList();
			// These handlers are attached after InitializeComponent has already set the grid to
			// three rows, so that first row-count change does not resize the form.
			JoinSecondaryKeyComboBoxGrid.AttributeSelectionChanged += new System.EventHandler(AttributeSelectionChanged);
			JoinSecondaryKeyComboBoxGrid.RowCountChanged += new System.EventHandler(OnComboBoxGrid_RowCountChanged);
		}


		//Used when defining join using selected class as primary
		public unsafe void InitializeToDefine(string SelectedFeatureSource, string SelectedSchema, string SelectedTable, string LayerHandler, String SelectedExtension)
		{
			Autodesk.Gis.Map.QualifiedDataName	qName;
			// The trailing nulls leave the extra name parts empty; only a feature class or data
			// table result is accepted below.
			qName = QualifiedDataName.newQualifiedFdoDataName(SelectedFeatureSource, SelectedSchema, SelectedTable, null, null, null, null);
			if (qName.DataNameType == Autodesk.Gis.Map.QualifiedDataName.Type.keFeatureClass || qName.DataNameType == QualifiedDataName.Type.keDataTable)
			{
				PrimaryTableName = (Autodesk.Gis.Map.DataTableDataName)qName;
				Text = Resource.String("DefineJoinCaption");
				PrimaryTableEditControl.Text = string.Format(Resource.String("QualifiedTableFormattedName"), PrimaryTableName.FeatureSource, PrimaryTableName.Schema, PrimaryTableName.DataTable);
				// Width keeps equal margins on both sides, for example a 500 pixel form with the
				// label at X 12 gives 476; height is capped at 40 so a long name wraps instead of
				// growing the dialog.
				PrimaryTableLabel.MaximumSize = new Size(this.Size.Width - (PrimaryTableLabel.Location.X * 2), 40);
				PrimaryTableLabel.AutoSize = true;
                // SecondaryTableName is still null here, so this leaves OK and the join options
                // disabled until a secondary table is chosen.
                EnableDisableControls();
                this.SecondaryDataTableComboBoxTree.Focus();

				CreateJoin = true;

				this.LayerHandler = LayerHandler;
			}

			m_bChangeRequiringConfirm = false;
			m_bRequiresCommit = true;
			m_bJustCommitExtension = true;
			// Runs even when the name was not a feature class or table, so the extension pointer
			// is set whatever the branch did.
			this.pExtension = StaticFunctions.AddStaticExtensionIfNeccessary(qName.FeatureSource, SelectedExtension);
		}

		/// <summary>
		/// Same as the five-argument overload but leaves pExtension and the just-commit flag
		/// untouched.
		/// </summary>
		public void InitializeToDefine(string SelectedFeatureSource, string SelectedSchema, string SelectedTable, string LayerHandler)
		{
			Autodesk.Gis.Map.QualifiedDataName	qName;
			qName = QualifiedDataName.newQualifiedFdoDataName(SelectedFeatureSource, SelectedSchema, SelectedTable, null, null, null, null);
			if (qName.DataNameType == Autodesk.Gis.Map.QualifiedDataName.Type.keFeatureClass || qName.DataNameType == QualifiedDataName.Type.keDataTable)
			{
				PrimaryTableName = (Autodesk.Gis.Map.DataTableDataName)qName;
				Text = Resource.String("DefineJoinCaption");
				PrimaryTableEditControl.Text = string.Format(Resource.String("QualifiedTableFormattedName"), PrimaryTableName.FeatureSource, PrimaryTableName.Schema, PrimaryTableName.DataTable);
				PrimaryTableLabel.MaximumSize = new Size(this.Size.Width - (PrimaryTableLabel.Location.X * 2), 40);
				PrimaryTableLabel.AutoSize = true;
                EnableDisableControls();
                this.SecondaryDataTableComboBoxTree.Focus();

				CreateJoin = true;

				this.LayerHandler = LayerHandler;
			}

			m_bChangeRequiringConfirm = false;
			m_bRequiresCommit = true;
		}

		//Used when defining join using a join table
		public unsafe void	InitializeToAppend(string SelectedFeatureSource, MdfModel.Extension* pExtension)
		{
			this.pExtension = pExtension;
			Autodesk.Gis.Map.DataTableDataName PrimaryTableName = StaticFunctions.GetPrimaryJoinTable(SelectedFeatureSource, pExtension);
			this.PrimaryTableName = PrimaryTableName;
			if (null != PrimaryTableName)
			{
				Text = Resource.String("DefineJoinCaption");
				PrimaryTableEditControl.Text = string.Format(Resource.String("QualifiedTableFormattedName"), PrimaryTableName.FeatureSource, PrimaryTableName.Schema, PrimaryTableName.DataTable);
				PrimaryTableLabel.MaximumSize = new Size(this.Size.Width - (PrimaryTableLabel.Location.X * 2), 40);
				PrimaryTableLabel.AutoSize = true;
                EnableDisableControls();
                this.SecondaryDataTableComboBoxTree.Focus();

				CreateJoin = true;
			}
			m_bChangeRequiringConfirm = false;
		}

		/// <summary>
		/// Loads an existing join by name: secondary table, key pairs, join type and relationship
		/// are read back from the extension before controls are enabled.
		/// </summary>
		public unsafe void InitializeToEdit(string SelectedFeatureSource, MdfModel.Extension* pExtension, string SelectedJoin)
		{
			this.pExtension = pExtension;

            System.Collections.ArrayList CurrentGridPairs;

            Autodesk.Gis.Map.DataTableDataName PrimaryTableName = StaticFunctions.GetPrimaryJoinTable(SelectedFeatureSource, pExtension);
			this.PrimaryTableName = PrimaryTableName; 
			if (null != PrimaryTableName)
			{
				PrimaryTableEditControl.Text = string.Format(Resource.String("QualifiedTableFormattedName"), PrimaryTableName.FeatureSource, PrimaryTableName.Schema, PrimaryTableName.DataTable);
				PrimaryTableLabel.MaximumSize = new Size(this.Size.Width - (PrimaryTableLabel.Location.X * 2), 40);
				PrimaryTableLabel.AutoSize = true;

				JoinName = SelectedJoin;

				Text = Resource.String("EditJoinCaption");

				Autodesk.Gis.Map.DataTableDataName joinTableName = StaticFunctions.GetSecondaryJoinTable(pExtension, SelectedJoin);
				// Must be set before EnableDisableControls below, otherwise the controls would
				// stay disabled for a join that already exists.
				SecondaryTableName = joinTableName;
				SecondaryDataTableComboBoxTree.SelectedDataName = joinTableName;

				CurrentGridPairs = StaticFunctions.GetCurrentGridPairs(pExtension, SelectedJoin);
				if (CurrentGridPairs != null)
				{
					// Classes and pairs must be given to the grid before Reset so the reset rows
					// show the stored pairs.
					JoinSecondaryKeyComboBoxGrid.PrimaryClasses = StaticFunctions.GetPrimaryClasses(PrimaryTableName.FeatureSource, pExtension, JoinName);
					JoinSecondaryKeyComboBoxGrid.SecondaryClass = StaticFunctions.GetJoinSecondaryClass(SecondaryTableName.FeatureSource, SecondaryTableName.Schema, SecondaryTableName.DataTable);

					JoinSecondaryKeyComboBoxGrid.SelectedAttributesPairs = CurrentGridPairs;
					JoinSecondaryKeyComboBoxGrid.Reset();

					CreateJoin = false;

					MdfModel.AttributeRelate *attributeRelate = StaticFunctions.GetAttributeRelate(pExtension, SelectedJoin); 
					if (attributeRelate != null)
					{
						bool IsLeftOuterJoin = (StaticFunctions.AttributeRelateGetRelateType(attributeRelate) == MdfModel.AttributeRelate.RelateType.ERT_LEFT_OUTER_JOIN);
						LeftOuterJoinRadioButton.Checked = IsLeftOuterJoin;
						// Written as the negation of the left-outer test, so exactly one join-type
						// button ends up checked.
						InnerJoinRadioButton.Checked = (StaticFunctions.AttributeRelateGetRelateType(attributeRelate) != MdfModel.AttributeRelate.RelateType.ERT_LEFT_OUTER_JOIN) ? true : false;

						if (StaticFunctions.AttributeRelateGetIsOneToOne(attributeRelate))
						{
							OneToOneRadioButton.Checked = true;
						}
						else
						{
							OneToManyRadioButton.Checked = true;
						}
					}
				}
				EnableDisableControls();
                this.SecondaryDataTableComboBoxTree.Focus();

				// Cleared only after the radio buttons above were set, since their CheckedChanged
				// handlers set it to true.
				m_bChangeRequiringConfirm = false;
			}
		}

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // Only managed components are released when called from Dispose; the finalizer path
            // goes straight to the base.
            if( disposing )
            {
                if(components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        
		#region Methods
		/// <summary>
		/// Recomputes which controls are usable from the current table names and grid rows, then
		/// refreshes the pictures.
		/// </summary>
		protected void EnableDisableControls()
		{
			if (SecondaryTableName == null)
			{
				btnOK.Enabled = false;
				JoinSecondaryKeyComboBoxGrid.Enabled = false;
				LeftOuterJoinRadioButton.Enabled = false;
				InnerJoinRadioButton.Enabled = false;
				OneToOneRadioButton.Enabled = false;
				OneToManyRadioButton.Enabled = false;
			}
			else
			{
				// Both feature sources must be editable; one read-only side disables the grid, OK
				// and all options.
				bool bEnable = StaticFunctions.IsEditable(PrimaryTableName.FeatureSource) && StaticFunctions.IsEditable(SecondaryTableName.FeatureSource);
				JoinSecondaryKeyComboBoxGrid.Enabled = bEnable;

				bool bSelectedPrimary = false;
				// Starts true so rows with no primary column chosen do not block OK; it turns
				// false only for a half-filled row.
				bool bSelectedSecondary = true;

				for (int ndx = 0; ndx < JoinSecondaryKeyComboBoxGrid.RowCount; ++ndx)
				{
					Autodesk.Gis.GeoSpatialPlatform.UI.ComboBoxGridRow row = JoinSecondaryKeyComboBoxGrid.GetRow(ndx);
					// Index 0 is treated as no choice. Rows (2,3),(0,0) give OK enabled; rows
					// (2,3),(1,0) stop at the second row and disable OK.
					if (0 < row.ComboBoxPrimary.SelectedIndex)
					{
						if (0 < row.ComboBoxSecondary.SelectedIndex)
						{
							bSelectedPrimary = true;
						}
						else
						{
							bSelectedSecondary = false;
							break;
						}
					}
				}
				// OK needs at least one fully paired row and no row with a primary column but no
				// secondary one.
				btnOK.Enabled = bEnable && bSelectedPrimary && bSelectedSecondary;
				LeftOuterJoinRadioButton.Enabled = bEnable;
				InnerJoinRadioButton.Enabled = bEnable;
				OneToOneRadioButton.Enabled = bEnable;
				OneToManyRadioButton.Enabled = bEnable;
			}

			UpdateImages();
		}
		/// <summary>
		/// Picks each picture's bitmap by name, adding "_dim" when the options are disabled or that
		/// option is not the checked one.
		/// </summary>
		protected void UpdateImages()
		{
			// One enabled state serves all four pictures because EnableDisableControls enables or
			// disables the four buttons together.
			bool bEnabled = LeftOuterJoinRadioButton.Enabled;
			bool bLeftOuterJoin = LeftOuterJoinRadioButton.Checked;
			bool bInnerJoin = OneToOneRadioButton.Checked;

			// Enabled with left outer checked gives "join_type_left_outer" and
			// "join_type_inner_dim"; disabled gives the dim form of both.
			LeftOuterImage.Image = (Image)Resource.Bitmap( "join_type_left_outer" + (bEnabled ? (bLeftOuterJoin ? "" : "_dim") : "_dim"));
			InnerJoinImage.Image = (Image)Resource.Bitmap("join_type_inner" + (bEnabled ? (bLeftOuterJoin ? "_dim" : "") : "_dim"));
			// The relationship pictures follow OneToOneRadioButton: when it is checked the
			// one-to-one picture is bright and one-to-many dim.
			OneToOneImage.Image = (Image)Resource.Bitmap("join_relationship_one_to_one" + (bEnabled ? (bInnerJoin ? "" : "_dim") : "_dim"));
			OneToManyImage.Image = (Image)Resource.Bitmap("join_relationship_one_to_many" + (bEnabled ? (bInnerJoin ? "_dim" : "") : "_dim"));
		}
		#endregion
        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(JoinsForm));
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnHelp = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.JoinTypeGroupBox = new System.Windows.Forms.GroupBox();
            this.InnerJoinImage = new System.Windows.Forms.PictureBox();
            this.LeftOuterImage = new System.Windows.Forms.PictureBox();
            this.InnerJoinLabel = new System.Windows.Forms.Label();
            this.LeftOuterLabel = new System.Windows.Forms.Label();
            this.InnerJoinRadioButton = new System.Windows.Forms.RadioButton();
            this.LeftOuterJoinRadioButton = new System.Windows.Forms.RadioButton();
            this.PrimaryTableLabel = new System.Windows.Forms.Label();
            this.SecondaryTableLabel = new System.Windows.Forms.Label();
            this.PrimaryColumnsLabel = new System.Windows.Forms.Label();
            this.SecondaryColumnsLabel = new System.Windows.Forms.Label();
            this.SecondaryDataTableComboBoxTree = new Autodesk.Gis.Map.UI.DataExtension.DataNameComboBoxTree();
            this.JoinSecondaryKeyComboBoxGrid = new Autodesk.Gis.GeoSpatialPlatform.UI.JoinSecondaryKeyComboBoxGrid();
            this.RelationshipGroupBox = new System.Windows.Forms.GroupBox();
            this.OneToManyImage = new System.Windows.Forms.PictureBox();
            this.OneToOneImage = new System.Windows.Forms.PictureBox();
            this.OneToManyLabel = new System.Windows.Forms.Label();
            this.OneToOneLabel = new System.Windows.Forms.Label();
            this.OneToManyRadioButton = new System.Windows.Forms.RadioButton();
            this.OneToOneRadioButton = new System.Windows.Forms.RadioButton();
            this.LabelPrimaryTable = new System.Windows.Forms.Label();
            this.PrimaryTableEditControl = new System.Windows.Forms.TextBox();
            this.LearnMoreLinkLabel = new System.Windows.Forms.LinkLabel();
            this.JoinTypeGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.InnerJoinImage)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LeftOuterImage)).BeginInit();
            this.RelationshipGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.OneToManyImage)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.OneToOneImage)).BeginInit();
            this.SuspendLayout();
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnHelp
            // 
            resources.ApplyResources(this.btnHelp, "btnHelp");
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.UseVisualStyleBackColor = true;
            this.btnHelp.Click += new System.EventHandler(this.btnHelp_Click);
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Name = "btnOK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // JoinTypeGroupBox
            // 
            resources.ApplyResources(this.JoinTypeGroupBox, "JoinTypeGroupBox");
            this.JoinTypeGroupBox.Controls.Add(this.InnerJoinImage);
            this.JoinTypeGroupBox.Controls.Add(this.LeftOuterImage);
            this.JoinTypeGroupBox.Controls.Add(this.InnerJoinLabel);
            this.JoinTypeGroupBox.Controls.Add(this.LeftOuterLabel);
            this.JoinTypeGroupBox.Controls.Add(this.InnerJoinRadioButton);
            this.JoinTypeGroupBox.Controls.Add(this.LeftOuterJoinRadioButton);
            this.JoinTypeGroupBox.Name = "JoinTypeGroupBox";
            this.JoinTypeGroupBox.TabStop = false;
            // 
            // InnerJoinImage
            // 
            resources.ApplyResources(this.InnerJoinImage, "InnerJoinImage");
            this.InnerJoinImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.InnerJoinImage.Name = "InnerJoinImage";
            this.InnerJoinImage.TabStop = false;
            this.InnerJoinImage.Click += new System.EventHandler(this.imageInnerJoin_Click);
            // 
            // LeftOuterImage
            // 
            resources.ApplyResources(this.LeftOuterImage, "LeftOuterImage");
            this.LeftOuterImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.LeftOuterImage.Name = "LeftOuterImage";
            this.LeftOuterImage.TabStop = false;
            this.LeftOuterImage.Click += new System.EventHandler(this.imageLeftOuter_Click);
            // 
            // InnerJoinLabel
            // 
            resources.ApplyResources(this.InnerJoinLabel, "InnerJoinLabel");
            this.InnerJoinLabel.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.InnerJoinLabel.MaximumSize = new System.Drawing.Size(224, 64);
            this.InnerJoinLabel.Name = "InnerJoinLabel";
            // 
            // LeftOuterLabel
            // 
            resources.ApplyResources(this.LeftOuterLabel, "LeftOuterLabel");
            this.LeftOuterLabel.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.LeftOuterLabel.MaximumSize = new System.Drawing.Size(224, 64);
            this.LeftOuterLabel.Name = "LeftOuterLabel";
            // 
            // InnerJoinRadioButton
            // 
            resources.ApplyResources(this.InnerJoinRadioButton, "InnerJoinRadioButton");
            this.InnerJoinRadioButton.Name = "InnerJoinRadioButton";
            this.InnerJoinRadioButton.UseVisualStyleBackColor = true;
            this.InnerJoinRadioButton.MouseLeave += new System.EventHandler(this.InnerJoinRadioButton_MouseLeave);
            this.InnerJoinRadioButton.MouseEnter += new System.EventHandler(this.InnerJoinRadioButton_MouseEnter);
            this.InnerJoinRadioButton.CheckedChanged += new System.EventHandler(this.InnerJoinRadioButton_CheckedChanged);
            // 
            // LeftOuterJoinRadioButton
            // 
            resources.ApplyResources(this.LeftOuterJoinRadioButton, "LeftOuterJoinRadioButton");
            this.LeftOuterJoinRadioButton.Checked = true;
            this.LeftOuterJoinRadioButton.Name = "LeftOuterJoinRadioButton";
            this.LeftOuterJoinRadioButton.TabStop = true;
            this.LeftOuterJoinRadioButton.UseVisualStyleBackColor = true;
            this.LeftOuterJoinRadioButton.MouseEnter += new System.EventHandler(this.LeftOuterRadioButton_MouseEnter);
            this.LeftOuterJoinRadioButton.MouseLeave += new System.EventHandler(this.LeftOuterRadioButton_MouseLeave);
            this.LeftOuterJoinRadioButton.CheckedChanged += new System.EventHandler(this.LeftOuterJoinRadioButton_CheckedChanged);
            // 
            // PrimaryTableLabel
            // 
            resources.ApplyResources(this.PrimaryTableLabel, "PrimaryTableLabel");
            this.PrimaryTableLabel.Name = "PrimaryTableLabel";
            // 
            // SecondaryTableLabel
            // 
            resources.ApplyResources(this.SecondaryTableLabel, "SecondaryTableLabel");
            this.SecondaryTableLabel.Name = "SecondaryTableLabel";
            // 
            // PrimaryColumnsLabel
            // 
            resources.ApplyResources(this.PrimaryColumnsLabel, "PrimaryColumnsLabel");
            this.PrimaryColumnsLabel.Name = "PrimaryColumnsLabel";
            // 
            // SecondaryColumnsLabel
            // 
            resources.ApplyResources(this.SecondaryColumnsLabel, "SecondaryColumnsLabel");
            this.SecondaryColumnsLabel.Name = "SecondaryColumnsLabel";
            // 
            // SecondaryDataTableComboBoxTree
            // 
            resources.ApplyResources(this.SecondaryDataTableComboBoxTree, "SecondaryDataTableComboBoxTree");
            this.SecondaryDataTableComboBoxTree.Name = "SecondaryDataTableComboBoxTree";
            this.SecondaryDataTableComboBoxTree.AbsoluteChildrenSelectableOnly = true;
            this.SecondaryDataTableComboBoxTree.AutoExpand = true;
            this.SecondaryDataTableComboBoxTree.BranchSeparator = null;
            this.SecondaryDataTableComboBoxTree.Expanded = false;
            this.SecondaryDataTableComboBoxTree.FullPathText = true;
            this.SecondaryDataTableComboBoxTree.Imagelist = null;
            this.SecondaryDataTableComboBoxTree.SelectedDataName = null;
            this.SecondaryDataTableComboBoxTree.SelectedNode = null;
            this.SecondaryDataTableComboBoxTree.SelectionChanged += new System.EventHandler(this.ComboBox_SelChanged);
            // 
            // JoinSecondaryKeyComboBoxGrid
            // 
            resources.ApplyResources(this.JoinSecondaryKeyComboBoxGrid, "JoinSecondaryKeyComboBoxGrid");
            this.JoinSecondaryKeyComboBoxGrid.KeyImage = null;
            this.JoinSecondaryKeyComboBoxGrid.Name = "JoinSecondaryKeyComboBoxGrid";
            this.JoinSecondaryKeyComboBoxGrid.SelectedAttributesPairs = ((System.Collections.ArrayList)(resources.GetObject("JoinSecondaryKeyComboBoxGrid.SelectedAttributesPairs")));
            this.JoinSecondaryKeyComboBoxGrid.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            // 
            // RelationshipGroupBox
            // 
            resources.ApplyResources(this.RelationshipGroupBox, "RelationshipGroupBox");
            this.RelationshipGroupBox.Controls.Add(this.OneToManyImage);
            this.RelationshipGroupBox.Controls.Add(this.OneToOneImage);
            this.RelationshipGroupBox.Controls.Add(this.OneToManyLabel);
            this.RelationshipGroupBox.Controls.Add(this.OneToOneLabel);
            this.RelationshipGroupBox.Controls.Add(this.OneToManyRadioButton);
            this.RelationshipGroupBox.Controls.Add(this.OneToOneRadioButton);
            this.RelationshipGroupBox.Name = "RelationshipGroupBox";
            this.RelationshipGroupBox.TabStop = false;
            // 
            // OneToManyImage
            // 
            resources.ApplyResources(this.OneToManyImage, "OneToManyImage");
            this.OneToManyImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.OneToManyImage.Name = "OneToManyImage";
            this.OneToManyImage.TabStop = false;
            this.OneToManyImage.Click += new System.EventHandler(this.imageOneToMany_Click);
            // 
            // OneToOneImage
            // 
            resources.ApplyResources(this.OneToOneImage, "OneToOneImage");
            this.OneToOneImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.OneToOneImage.Name = "OneToOneImage";
            this.OneToOneImage.TabStop = false;
            this.OneToOneImage.Click += new System.EventHandler(this.imageOneToOne_Click);
            // 
            // OneToManyLabel
            // 
            resources.ApplyResources(this.OneToManyLabel, "OneToManyLabel");
            this.OneToManyLabel.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.OneToManyLabel.MaximumSize = new System.Drawing.Size(224, 64);
            this.OneToManyLabel.Name = "OneToManyLabel";
            // 
            // OneToOneLabel
            // 
            resources.ApplyResources(this.OneToOneLabel, "OneToOneLabel");
            this.OneToOneLabel.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.OneToOneLabel.MaximumSize = new System.Drawing.Size(224, 64);
            this.OneToOneLabel.Name = "OneToOneLabel";
            // 
            // OneToManyRadioButton
            // 
            resources.ApplyResources(this.OneToManyRadioButton, "OneToManyRadioButton");
            this.OneToManyRadioButton.Name = "OneToManyRadioButton";
            this.OneToManyRadioButton.UseVisualStyleBackColor = true;
            this.OneToManyRadioButton.MouseLeave += new System.EventHandler(this.OneToManyRadioButton_MouseLeave);
            this.OneToManyRadioButton.MouseEnter += new System.EventHandler(this.OneToManyRadioButton_MouseEnter);
            this.OneToManyRadioButton.CheckedChanged += new System.EventHandler(this.OneToManyRadioButton_CheckedChanged);
            // 
            // OneToOneRadioButton
            // 
            resources.ApplyResources(this.OneToOneRadioButton, "OneToOneRadioButton");
            this.OneToOneRadioButton.Checked = true;
            this.OneToOneRadioButton.Name = "OneToOneRadioButton";
            this.OneToOneRadioButton.TabStop = true;
            this.OneToOneRadioButton.UseVisualStyleBackColor = true;
            this.OneToOneRadioButton.MouseLeave += new System.EventHandler(this.OneToOneRadioButton_MouseLeave);
            this.OneToOneRadioButton.MouseEnter += new System.EventHandler(this.OneToOneRadioButton_MouseEnter);
            this.OneToOneRadioButton.CheckedChanged += new System.EventHandler(this.OneToOneRadioButton_CheckedChanged);
            // 
            // LabelPrimaryTable
            // 
            resources.ApplyResources(this.LabelPrimaryTable, "LabelPrimaryTable");
            this.LabelPrimaryTable.Name = "LabelPrimaryTable";
            // 
            // PrimaryTableEditControl
            // 
            resources.ApplyResources(this.PrimaryTableEditControl, "PrimaryTableEditControl");
            this.PrimaryTableEditControl.Name = "PrimaryTableEditControl";
            this.PrimaryTableEditControl.ReadOnly = true;
            this.PrimaryTableEditControl.TabStop = false;
            // 
            // LearnMoreLinkLabel
            // 
            resources.ApplyResources(this.LearnMoreLinkLabel, "LearnMoreLinkLabel");
            this.LearnMoreLinkLabel.Name = "LearnMoreLinkLabel";
            this.LearnMoreLinkLabel.TabStop = true;
            this.LearnMoreLinkLabel.VisitedLinkColor = System.Drawing.Color.Blue;
            this.LearnMoreLinkLabel.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.LinkLabelLearnMore_LinkClicked);
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.LearnMoreLinkLabel);
            this.Controls.Add(this.PrimaryTableEditControl);
            this.Controls.Add(this.LabelPrimaryTable);
            this.Controls.Add(this.RelationshipGroupBox);
            this.Controls.Add(this.SecondaryColumnsLabel);
            this.Controls.Add(this.PrimaryColumnsLabel);
            this.Controls.Add(this.SecondaryDataTableComboBoxTree);
            this.Controls.Add(this.JoinSecondaryKeyComboBoxGrid);
            this.Controls.Add(this.SecondaryTableLabel);
            this.Controls.Add(this.PrimaryTableLabel);
            this.Controls.Add(this.JoinTypeGroupBox);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnHelp);
            this.Controls.Add(this.btnCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "JoinsForm";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.JoinsForm_Load);
            this.JoinTypeGroupBox.ResumeLayout(false);
            this.JoinTypeGroupBox.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.InnerJoinImage)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LeftOuterImage)).EndInit();
            this.RelationshipGroupBox.ResumeLayout(false);
            this.RelationshipGroupBox.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.OneToManyImage)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.OneToOneImage)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

            JoinSecondaryKeyComboBoxGrid.RowCount = 3;
            Icon = ToolUtils.Icons.MapIcon;
        }
        #endregion
        /// <summary>
        /// Builds a managed string from the native pointer returned by HelpBuild.
        /// </summary>
        private unsafe String HelpFile
        {
            get
            {
                return new String(HelpBuild.QuadatorHelpFile());
            }
        }
        private String HelpFilePath
        {
            get
            {
                String FullPath = HelpFile;
                // This removes everything from the last backslash onward, leaving the folder that
                // holds the help file. For example, "C:\\Help\\quadator.chm" becomes "C:\\Help".
                int lastSlash = FullPath.LastIndexOf('\\');
                return FullPath.Remove(lastSlash);
            }
        }

        /// <summary>
        /// Topic name passed when opening help for this dialog.
        /// </summary>
        private String HelpTopic
        {
            get
            {
                return "create_a_join_dialog_box";
            }
        }
		private void JoinsForm_HelpRequested(object sender, System.Windows.Forms.HelpEventArgs e)
		{
			ShowHelpForThisDialog();
		}


		/// <summary>
		/// Grid selections change whether OK may be enabled, so controls are recomputed on each
		/// change.
		/// </summary>
		private void AttributeSelectionChanged(object sender, System.EventArgs e)
		{
			m_bChangeRequiringConfirm = true;
			EnableDisableControls();
		}

		private void btnHelp_Click(object sender, System.EventArgs e)
		{
			ShowHelpForThisDialog();
		}

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			Close();
		}


		/// <summary>
		/// Clicking a picture checks its radio button, whose CheckedChanged handler then redraws
		/// the pictures.
		/// </summary>
		private void imageLeftOuter_Click(object sender, System.EventArgs e)
		{
			m_bChangeRequiringConfirm = true;
			LeftOuterJoinRadioButton.Checked = true;
		}

		private void imageInnerJoin_Click(object sender, System.EventArgs e)
		{
			m_bChangeRequiringConfirm = true;
			InnerJoinRadioButton.Checked = true;
		}
		private void imageOneToOne_Click(object sender, System.EventArgs e)
		{
			m_bChangeRequiringConfirm = true;
			OneToOneRadioButton.Checked = true;
		}

		private void imageOneToMany_Click(object sender, System.EventArgs e)
		{
			m_bChangeRequiringConfirm = true;
			OneToManyRadioButton.Checked = true;
		}

		private void JoinsForm_Load (object sender, System.EventArgs e)
		{
		}

		/// <summary>
		/// Grows or shrinks the form by one grid row height per added or removed row so the grid
		/// keeps room below it.
		/// </summary>
		private void OnComboBoxGrid_RowCountChanged(object sender, EventArgs e)
		{
			m_bChangeRequiringConfirm = true;
			ComboBoxGrid.RowCountChangedArgs argsRowCountChanged = (ComboBoxGrid.RowCountChangedArgs)e;
			int RowNumberChange = argsRowCountChanged.newRowNumber - argsRowCountChanged.oldRowNumber;
			// Per-row height is the grid height divided by its current row count; a 120 pixel grid
			// with 4 rows gives 30, so going from 3 to 4 rows adds 30 pixels.
			int SingleRowSize = JoinSecondaryKeyComboBoxGrid.Size.Height/JoinSecondaryKeyComboBoxGrid.RowCount;

			// AutoSize is turned off so the explicit size set next is kept.
			this.AutoSize = false;
			Size size = new Size(this.Size.Width, this.Size.Height + SingleRowSize*RowNumberChange);
			this.Size = size;
			this.PerformLayout();
		}

		/// <summary>
		/// Each CheckedChanged handler fires for both the button being checked and the one being
		/// cleared, so the pictures are refreshed twice per switch.
		/// </summary>
		private void InnerJoinRadioButton_CheckedChanged(object sender, System.EventArgs e)
		{
            UpdateImages();
			m_bChangeRequiringConfirm = true;
		}

		private void LeftOuterJoinRadioButton_CheckedChanged (object sender, System.EventArgs e)
		{
            UpdateImages();
			m_bChangeRequiringConfirm = true;
		}

		private void OneToOneRadioButton_CheckedChanged(object sender, System.EventArgs e)
		{
            UpdateImages();
			m_bChangeRequiringConfirm = true;
		}

		private void OneToManyRadioButton_CheckedChanged(object sender, System.EventArgs e)
		{
			UpdateImages();
			m_bChangeRequiringConfirm = true;
		}


        private void LinkLabelLearnMore_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // Opens a topic in a second help file kept in the same folder as the main help file.
            String HelpFile = HelpFilePath + "\\quadator_NFW.chm";

            Help.ShowHelp(this, HelpFile, HelpNavigator.Topic, "go.html#mID=MAPJOINS");
        } 
		/// <summary>
		/// Hover preview: shows the bright picture for an unchecked option; MouseLeave restores the
		/// normal state through UpdateImages.
		/// </summary>
		private void LeftOuterRadioButton_MouseEnter(object sender, System.EventArgs e)
		{
            if (!this.LeftOuterJoinRadioButton.Checked)
            {
                LeftOuterImage.Image = (Image)Resource.Bitmap("join_type_left_outer");
            }
		}

		private void LeftOuterRadioButton_MouseLeave(object sender, System.EventArgs e)
		{
            UpdateImages();
		}

		private void InnerJoinRadioButton_MouseEnter(object sender, System.EventArgs e)
		{
            if (!this.InnerJoinRadioButton.Checked)
            {
                InnerJoinImage.Image = (Image)Resource.Bitmap("join_type_inner");
            }
		}

		private void InnerJoinRadioButton_MouseLeave(object sender, System.EventArgs e)
		{
            UpdateImages();
		}

		private void OneToOneRadioButton_MouseEnter(object sender, System.EventArgs e)
        {
            if (!this.OneToOneRadioButton.Checked)
            {
                OneToOneImage.Image = (Image)Resource.Bitmap("join_relationship_one_to_one");
            }
		}

		private void OneToOneRadioButton_MouseLeave(object sender, System.EventArgs e)
		{
            UpdateImages();
		}

		private void OneToManyRadioButton_MouseEnter(object sender, System.EventArgs e)
		{
            if (!this.OneToManyRadioButton.Checked)
            {
                OneToManyImage.Image = (Image)Resource.Bitmap("join_relationship_one_to_many");
            }
		}

		private void OneToManyRadioButton_MouseLeave(object sender, System.EventArgs e)
		{
            UpdateImages();
		}
    }
}
