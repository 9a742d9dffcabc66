/*
 * Edits one feature class of a schema in a WinForms control. InitializeDataValue copies the
 * class's name, description, type, base class, abstract flag, identifier properties, unique
 * constraints, locking and long-transaction flags, and a provider-specific physical settings copy
 * into the controls. Each edit handler reports the change through SetLogicalOrPhysicalChanged.
 * CheckValidated checks the entries and DoCommit gathers them into one CommitHandle call. Unique
 * constraints live in a hidden TreeNode with one child per constraint. The visible constraint tree
 * holds clones of the constraint picked in the combo box, and SyncConstraint copies them back on
 * navigation and before commit.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Text;
using System.Windows.Forms;
using OSGeo.FDO.Schema;
using System.IO;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public partial class EditFeatureClass : BaseControl
    {
        #region private instance members
        /// <summary>
        /// The class being edited; every load, validation and commit step reads it, and Clone
        /// replaces it with another control's instance.
        /// </summary>
        private FeatureClass _feature;
        /// <summary>
        /// Numeric suffix for generated constraint names, starting at 1 and never reset. Loading
        /// two constraints yields Constraint1 and Constraint2, and the next new constraint then
        /// gets suffix 3.
        /// </summary>
        private int constraintCount = 1;
        /// <summary>
        /// Working copy of the physical settings shown in the property grid. It reaches the feature
        /// only in DoCommit, and only when IsPhysicalMappingChanged is set.
        /// </summary>
        private ClassPhysicalSettings _localClassPhysicalSettings;

        /// <summary>
        /// Hidden root that belongs to no TreeView. Each child is one constraint, keyed by the name
        /// shown in comboBoxConstraints, and its children are data-property nodes whose check state
        /// marks membership.
        /// </summary>
        private TreeNode constraintTreeNode = new TreeNode();
        /// <summary>
        /// Name of the constraint whose clones are loaded in the visible tree, so
        /// NavigateToConstraint can save those edits back before loading another; it is emptied
        /// once that copy must not be saved again.
        /// </summary>
        private String lastEditConstraint = string.Empty;
        #endregion

        #region Construction and Destruction
        /// <summary>
        /// _feature is set first and the controls are built before InitializeDataValue fills them.
        /// SetLogicalOrPhysicalChanged runs last, so the change flags raised by text and check
        /// handlers during filling are replaced by the caller's isChanged and
        /// isChangingPhysicalMapping.
        /// </summary>
        public EditFeatureClass(SchemaEditorForm mainForm, FeatureClass feature, Action.RollbackHandler rollback, Action.CommitHandler commit, bool isChanged, bool isChangingPhysicalMapping)
            : base(mainForm, feature, null, rollback, commit)
        {
            _feature = feature;
            InitializeComponent();
            InitializeDataValue();
            SetLogicalOrPhysicalChanged(isChanged, isChangingPhysicalMapping);
        }

        public EditFeatureClass(SchemaEditorForm mainForm, FeatureClass feature, Action.RollbackHandler rollback, Action.CommitHandler commit, bool isChanged, bool isChangingPhysicalMapping, bool isCreating)
            : this(mainForm, feature, rollback, commit, isChanged, isChangingPhysicalMapping)
        {

            // Runs after the chained constructor, so it overrides the ComboType state set in
            // setControlStatus: the type can be chosen only while creating and only if the
            // provider allows schema modification.
            ComboType.Enabled = isCreating && SchemaEditorForm.ProviderCapabilities.SupportsSchemaModification;
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Window Form Designer generated code
        /// <summary>
        /// This method is required for Windows Forms designer support.
        /// Do not change the method contents inside the source code editor. The Forms designer might
        /// not be able to load this method if it was changed manually.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(EditFeatureClass));
            this.label1 = new System.Windows.Forms.Label();
            this.EditName = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.EditDescription = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.ComboType = new System.Windows.Forms.ComboBox();
            this.label4 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.tableLayoutPanel3 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel4 = new System.Windows.Forms.TableLayoutPanel();
            this.button1 = new System.Windows.Forms.Button();
            this.button2 = new System.Windows.Forms.Button();
            this.identifier = new System.Windows.Forms.TreeView();
            this.label6 = new System.Windows.Forms.Label();
            this.labelLocking = new System.Windows.Forms.Label();
            this.labelLongTrans = new System.Windows.Forms.Label();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.RadioAbstractYes = new System.Windows.Forms.RadioButton();
            this.RadioAbstractNo = new System.Windows.Forms.RadioButton();
            this.ComboBaseClass = new System.Windows.Forms.ComboBox();
            this.label11 = new System.Windows.Forms.Label();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.tableLayoutPanel8 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel5 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel6 = new System.Windows.Forms.TableLayoutPanel();
            this.button3 = new System.Windows.Forms.Button();
            this.button4 = new System.Windows.Forms.Button();
            this.constraint = new System.Windows.Forms.TreeView();
            this.tableLayoutPanel9 = new System.Windows.Forms.TableLayoutPanel();
            this.radioYesLocking = new System.Windows.Forms.RadioButton();
            this.radioNoLocking = new System.Windows.Forms.RadioButton();
            this.tableLayoutPanel10 = new System.Windows.Forms.TableLayoutPanel();
            this.radioYesLongTrans = new System.Windows.Forms.RadioButton();
            this.radioNoLongTrans = new System.Windows.Forms.RadioButton();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.buttonNewConstraint = new System.Windows.Forms.Button();
            this.buttonDeleteConstraint = new System.Windows.Forms.Button();
            this.comboBoxConstraints = new System.Windows.Forms.ComboBox();
            this.tabPage2 = new System.Windows.Forms.TabPage();
            this.tableLayoutPanelPhysical = new System.Windows.Forms.TableLayoutPanel();
            this.labelTableName = new System.Windows.Forms.Label();
            this.textBoxTableName = new System.Windows.Forms.TextBox();
            this.labelPhysical = new System.Windows.Forms.Label();
            this.propertyGridClassPhysical = new System.Windows.Forms.PropertyGrid();
            this.buttonSetAllToDefault = new System.Windows.Forms.Button();
            this.tableLayoutPanelPhysicalOK = new System.Windows.Forms.TableLayoutPanel();
            this.buttonPhysicalOK = new System.Windows.Forms.Button();
            this.buttonPhysicalCancel = new System.Windows.Forms.Button();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.tableLayoutPanel3.SuspendLayout();
            this.tableLayoutPanel4.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this.tabControl1.SuspendLayout();
            this.tabPage1.SuspendLayout();
            this.tableLayoutPanel8.SuspendLayout();
            this.tableLayoutPanel5.SuspendLayout();
            this.tableLayoutPanel6.SuspendLayout();
            this.tableLayoutPanel9.SuspendLayout();
            this.tableLayoutPanel10.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.tabPage2.SuspendLayout();
            this.tableLayoutPanelPhysical.SuspendLayout();
            this.tableLayoutPanelPhysicalOK.SuspendLayout();
            this.SuspendLayout();
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            resources.ApplyResources(this.EditName, "EditName");
            this.EditName.Name = "EditName";
            this.EditName.TextChanged += new System.EventHandler(this.EditName_TextChanged);
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            resources.ApplyResources(this.EditDescription, "EditDescription");
            this.EditDescription.Name = "EditDescription";
            this.EditDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.EditDescription.TextChanged += new System.EventHandler(this.EditDescription_TextChanged);
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            this.ComboType.DisplayMember = "name";
            resources.ApplyResources(this.ComboType, "ComboType");
            this.ComboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ComboType.FormattingEnabled = true;
            this.ComboType.Items.AddRange(new object[] {
            new System.Windows.Forms.ColumnStyle(((System.Windows.Forms.SizeType)(resources.GetObject("ComboType.Items"))), ((float)(resources.GetObject("ComboType.Items1")))),
            new System.Windows.Forms.ColumnStyle(((System.Windows.Forms.SizeType)(resources.GetObject("ComboType.Items2"))), ((float)(resources.GetObject("ComboType.Items3")))),
            new System.Windows.Forms.ColumnStyle(((System.Windows.Forms.SizeType)(resources.GetObject("ComboType.Items4"))), ((float)(resources.GetObject("ComboType.Items5"))))});
            this.ComboType.Name = "ComboType";
            this.ComboType.ValueMember = "value";
            this.ComboType.SelectedIndexChanged += new System.EventHandler(this.ComboType_SelectedIndexChanged);
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            resources.ApplyResources(this.tableLayoutPanel3, "tableLayoutPanel3");
            this.tableLayoutPanel3.Controls.Add(this.tableLayoutPanel4, 1, 0);
            this.tableLayoutPanel3.Controls.Add(this.identifier, 0, 0);
            this.tableLayoutPanel3.Name = "tableLayoutPanel3";
            resources.ApplyResources(this.tableLayoutPanel4, "tableLayoutPanel4");
            this.tableLayoutPanel4.Controls.Add(this.button1, 0, 0);
            this.tableLayoutPanel4.Controls.Add(this.button2, 0, 1);
            this.tableLayoutPanel4.Name = "tableLayoutPanel4";
            this.tableLayoutPanel4.Paint += new System.Windows.Forms.PaintEventHandler(this.tableLayoutPanel4_Paint);
            resources.ApplyResources(this.button1, "button1");
            this.button1.Name = "button1";
            this.toolTip1.SetToolTip(this.button1, resources.GetString("button1.ToolTip"));
            this.button1.UseVisualStyleBackColor = true;
            this.button1.Click += new System.EventHandler(this.button1_Click);
            resources.ApplyResources(this.button2, "button2");
            this.button2.Name = "button2";
            this.toolTip1.SetToolTip(this.button2, resources.GetString("button2.ToolTip"));
            this.button2.UseVisualStyleBackColor = true;
            this.button2.Click += new System.EventHandler(this.button2_Click);
            this.identifier.CheckBoxes = true;
            resources.ApplyResources(this.identifier, "identifier");
            this.identifier.Name = "identifier";
            this.identifier.AfterCheck += new System.Windows.Forms.TreeViewEventHandler(this.identifier_AfterCheck);
            this.identifier.BeforeCheck += new System.Windows.Forms.TreeViewCancelEventHandler(this.identifier_BeforeCheck);
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            resources.ApplyResources(this.labelLocking, "labelLocking");
            this.labelLocking.Name = "labelLocking";
            resources.ApplyResources(this.labelLongTrans, "labelLongTrans");
            this.labelLongTrans.Name = "labelLongTrans";
            resources.ApplyResources(this.tableLayoutPanel2, "tableLayoutPanel2");
            this.tableLayoutPanel2.Controls.Add(this.RadioAbstractYes, 0, 0);
            this.tableLayoutPanel2.Controls.Add(this.RadioAbstractNo, 1, 0);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            this.tableLayoutPanel2.TabStop = true;
            resources.ApplyResources(this.RadioAbstractYes, "RadioAbstractYes");
            this.RadioAbstractYes.Name = "RadioAbstractYes";
            this.RadioAbstractYes.TabStop = true;
            this.RadioAbstractYes.UseVisualStyleBackColor = true;
            this.RadioAbstractYes.CheckedChanged += new System.EventHandler(this.RadioAbstractYes_CheckedChanged);
            resources.ApplyResources(this.RadioAbstractNo, "RadioAbstractNo");
            this.RadioAbstractNo.Checked = true;
            this.RadioAbstractNo.Name = "RadioAbstractNo";
            this.RadioAbstractNo.TabStop = true;
            this.RadioAbstractNo.UseVisualStyleBackColor = true;
            this.RadioAbstractNo.CheckedChanged += new System.EventHandler(this.RadioAbstractNo_CheckedChanged);
            this.ComboBaseClass.DisplayMember = "name";
            resources.ApplyResources(this.ComboBaseClass, "ComboBaseClass");
            this.ComboBaseClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ComboBaseClass.FormattingEnabled = true;
            this.ComboBaseClass.Name = "ComboBaseClass";
            this.ComboBaseClass.ValueMember = "value";
            this.ComboBaseClass.SelectedIndexChanged += new System.EventHandler(this.ComboBaseClass_SelectedIndexChanged);
            resources.ApplyResources(this.label11, "label11");
            this.label11.Name = "label11";
            this.tabControl1.Controls.Add(this.tabPage1);
            this.tabControl1.Controls.Add(this.tabPage2);
            resources.ApplyResources(this.tabControl1, "tabControl1");
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Selected += new System.Windows.Forms.TabControlEventHandler(this.tabControl1_Selected);
            this.tabControl1.SelectedIndexChanged += new System.EventHandler(this.tabControl1_SelectedIndexChanged);
            resources.ApplyResources(this.tabPage1, "tabPage1");
            this.tabPage1.Controls.Add(this.tableLayoutPanel8);
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.UseVisualStyleBackColor = true;
            resources.ApplyResources(this.tableLayoutPanel8, "tableLayoutPanel8");
            this.tableLayoutPanel8.Controls.Add(this.tableLayoutPanel5, 0, 14);
            this.tableLayoutPanel8.Controls.Add(this.label1, 0, 0);
            this.tableLayoutPanel8.Controls.Add(this.label6, 0, 12);
            this.tableLayoutPanel8.Controls.Add(this.tableLayoutPanel3, 0, 11);
            this.tableLayoutPanel8.Controls.Add(this.label5, 0, 10);
            this.tableLayoutPanel8.Controls.Add(this.label4, 0, 6);
            this.tableLayoutPanel8.Controls.Add(this.ComboType, 0, 5);
            this.tableLayoutPanel8.Controls.Add(this.label3, 0, 4);
            this.tableLayoutPanel8.Controls.Add(this.EditDescription, 0, 3);
            this.tableLayoutPanel8.Controls.Add(this.label2, 0, 2);
            this.tableLayoutPanel8.Controls.Add(this.EditName, 0, 1);
            this.tableLayoutPanel8.Controls.Add(this.ComboBaseClass, 0, 7);
            this.tableLayoutPanel8.Controls.Add(this.tableLayoutPanel2, 0, 9);
            this.tableLayoutPanel8.Controls.Add(this.label11, 0, 8);
            this.tableLayoutPanel8.Controls.Add(this.tableLayoutPanel9, 0, 15);
            this.tableLayoutPanel8.Controls.Add(this.tableLayoutPanel10, 0, 16);
            this.tableLayoutPanel8.Controls.Add(this.tableLayoutPanel1, 0, 13);
            this.tableLayoutPanel8.Name = "tableLayoutPanel8";
            resources.ApplyResources(this.tableLayoutPanel5, "tableLayoutPanel5");
            this.tableLayoutPanel5.Controls.Add(this.tableLayoutPanel6, 1, 0);
            this.tableLayoutPanel5.Controls.Add(this.constraint, 0, 0);
            this.tableLayoutPanel5.Name = "tableLayoutPanel5";
            resources.ApplyResources(this.tableLayoutPanel6, "tableLayoutPanel6");
            this.tableLayoutPanel6.Controls.Add(this.button3, 0, 0);
            this.tableLayoutPanel6.Controls.Add(this.button4, 0, 1);
            this.tableLayoutPanel6.Name = "tableLayoutPanel6";
            resources.ApplyResources(this.button3, "button3");
            this.button3.Name = "button3";
            this.toolTip1.SetToolTip(this.button3, resources.GetString("button3.ToolTip"));
            this.button3.UseVisualStyleBackColor = true;
            this.button3.Click += new System.EventHandler(this.button3_Click);
            resources.ApplyResources(this.button4, "button4");
            this.button4.Name = "button4";
            this.toolTip1.SetToolTip(this.button4, resources.GetString("button4.ToolTip"));
            this.button4.UseVisualStyleBackColor = true;
            this.button4.Click += new System.EventHandler(this.button4_Click);
            this.constraint.CheckBoxes = true;
            resources.ApplyResources(this.constraint, "constraint");
            this.constraint.Name = "constraint";
            this.constraint.AfterCheck += new System.Windows.Forms.TreeViewEventHandler(this.constraint_AfterCheck);
            this.constraint.BeforeCheck += new System.Windows.Forms.TreeViewCancelEventHandler(this.constraint_BeforeCheck);
            resources.ApplyResources(this.tableLayoutPanel9, "tableLayoutPanel9");
            this.tableLayoutPanel9.Controls.Add(this.labelLocking, 0, 0);
            this.tableLayoutPanel9.Controls.Add(this.radioYesLocking, 1, 0);
            this.tableLayoutPanel9.Controls.Add(this.radioNoLocking, 2, 0);
            this.tableLayoutPanel9.Name = "tableLayoutPanel9";
            resources.ApplyResources(this.radioYesLocking, "radioYesLocking");
            this.radioYesLocking.Name = "radioYesLocking";
            this.radioYesLocking.TabStop = true;
            this.radioYesLocking.UseVisualStyleBackColor = true;
            this.radioYesLocking.CheckedChanged += new System.EventHandler(this.radioYesLocking_CheckedChanged);
            resources.ApplyResources(this.radioNoLocking, "radioNoLocking");
            this.radioNoLocking.Name = "radioNoLocking";
            this.radioNoLocking.TabStop = true;
            this.radioNoLocking.UseVisualStyleBackColor = true;
            this.radioNoLocking.CheckedChanged += new System.EventHandler(this.radioNoButton_CheckedChanged);
            resources.ApplyResources(this.tableLayoutPanel10, "tableLayoutPanel10");
            this.tableLayoutPanel10.Controls.Add(this.labelLongTrans, 0, 0);
            this.tableLayoutPanel10.Controls.Add(this.radioYesLongTrans, 1, 0);
            this.tableLayoutPanel10.Controls.Add(this.radioNoLongTrans, 2, 0);
            this.tableLayoutPanel10.Name = "tableLayoutPanel10";
            resources.ApplyResources(this.radioYesLongTrans, "radioYesLongTrans");
            this.radioYesLongTrans.Name = "radioYesLongTrans";
            this.radioYesLongTrans.TabStop = true;
            this.radioYesLongTrans.UseVisualStyleBackColor = true;
            this.radioYesLongTrans.CheckedChanged += new System.EventHandler(this.radioYesLongTrans_CheckedChanged);
            resources.ApplyResources(this.radioNoLongTrans, "radioNoLongTrans");
            this.radioNoLongTrans.Name = "radioNoLongTrans";
            this.radioNoLongTrans.TabStop = true;
            this.radioNoLongTrans.UseVisualStyleBackColor = true;
            this.radioNoLongTrans.CheckedChanged += new System.EventHandler(this.radioNoLongTrans_CheckedChanged);
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.buttonNewConstraint, 1, 0);
            this.tableLayoutPanel1.Controls.Add(this.buttonDeleteConstraint, 2, 0);
            this.tableLayoutPanel1.Controls.Add(this.comboBoxConstraints, 0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            resources.ApplyResources(this.buttonNewConstraint, "buttonNewConstraint");
            this.buttonNewConstraint.Name = "buttonNewConstraint";
            this.buttonNewConstraint.UseVisualStyleBackColor = true;
            this.buttonNewConstraint.Click += new System.EventHandler(this.buttonNewConstraint_Click);
            resources.ApplyResources(this.buttonDeleteConstraint, "buttonDeleteConstraint");
            this.buttonDeleteConstraint.Name = "buttonDeleteConstraint";
            this.buttonDeleteConstraint.UseVisualStyleBackColor = true;
            this.buttonDeleteConstraint.Click += new System.EventHandler(this.buttonDeleteConstraint_Click);
            resources.ApplyResources(this.comboBoxConstraints, "comboBoxConstraints");
            this.comboBoxConstraints.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxConstraints.FormattingEnabled = true;
            this.comboBoxConstraints.Name = "comboBoxConstraints";
            this.comboBoxConstraints.SelectedIndexChanged += new System.EventHandler(this.comboBoxConstraints_SelectedIndexChanged);
            resources.ApplyResources(this.tabPage2, "tabPage2");
            this.tabPage2.Controls.Add(this.tableLayoutPanelPhysical);
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.UseVisualStyleBackColor = true;
            resources.ApplyResources(this.tableLayoutPanelPhysical, "tableLayoutPanelPhysical");
            this.tableLayoutPanelPhysical.Controls.Add(this.labelTableName, 0, 0);
            this.tableLayoutPanelPhysical.Controls.Add(this.textBoxTableName, 0, 1);
            this.tableLayoutPanelPhysical.Controls.Add(this.labelPhysical, 0, 2);
            this.tableLayoutPanelPhysical.Controls.Add(this.propertyGridClassPhysical, 0, 3);
            this.tableLayoutPanelPhysical.Controls.Add(this.buttonSetAllToDefault, 0, 4);
            this.tableLayoutPanelPhysical.Controls.Add(this.tableLayoutPanelPhysicalOK, 0, 5);
            this.tableLayoutPanelPhysical.Name = "tableLayoutPanelPhysical";
            resources.ApplyResources(this.labelTableName, "labelTableName");
            this.labelTableName.Name = "labelTableName";
            resources.ApplyResources(this.textBoxTableName, "textBoxTableName");
            this.textBoxTableName.Name = "textBoxTableName";
            this.textBoxTableName.TextChanged += new System.EventHandler(this.textBoxTableName_TextChanged);
            resources.ApplyResources(this.labelPhysical, "labelPhysical");
            this.labelPhysical.Name = "labelPhysical";
            resources.ApplyResources(this.propertyGridClassPhysical, "propertyGridClassPhysical");
            this.propertyGridClassPhysical.Name = "propertyGridClassPhysical";
            this.propertyGridClassPhysical.ToolbarVisible = false;
            this.propertyGridClassPhysical.PropertyValueChanged += new System.Windows.Forms.PropertyValueChangedEventHandler(this.propertyGridClassPhysical_PropertyValueChanged);
            resources.ApplyResources(this.buttonSetAllToDefault, "buttonSetAllToDefault");
            this.buttonSetAllToDefault.Name = "buttonSetAllToDefault";
            this.buttonSetAllToDefault.UseVisualStyleBackColor = true;
            this.buttonSetAllToDefault.Click += new System.EventHandler(this.buttonSetAllToDefault_Click);
            resources.ApplyResources(this.tableLayoutPanelPhysicalOK, "tableLayoutPanelPhysicalOK");
            this.tableLayoutPanelPhysicalOK.Controls.Add(this.buttonPhysicalOK, 0, 0);
            this.tableLayoutPanelPhysicalOK.Controls.Add(this.buttonPhysicalCancel, 1, 0);
            this.tableLayoutPanelPhysicalOK.Name = "tableLayoutPanelPhysicalOK";
            resources.ApplyResources(this.buttonPhysicalOK, "buttonPhysicalOK");
            this.buttonPhysicalOK.Name = "buttonPhysicalOK";
            this.buttonPhysicalOK.UseVisualStyleBackColor = true;
            this.buttonPhysicalOK.Click += new System.EventHandler(this.buttonPhysicalOK_Click);
            resources.ApplyResources(this.buttonPhysicalCancel, "buttonPhysicalCancel");
            this.buttonPhysicalCancel.Name = "buttonPhysicalCancel";
            this.buttonPhysicalCancel.UseVisualStyleBackColor = true;
            this.buttonPhysicalCancel.Click += new System.EventHandler(this.buttonPhysicalCancel_Click);
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabControl1);
            this.Name = "EditFeatureClass";
            this.tableLayoutPanel3.ResumeLayout(false);
            this.tableLayoutPanel4.ResumeLayout(false);
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel2.PerformLayout();
            this.tabControl1.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            this.tabPage1.PerformLayout();
            this.tableLayoutPanel8.ResumeLayout(false);
            this.tableLayoutPanel8.PerformLayout();
            this.tableLayoutPanel5.ResumeLayout(false);
            this.tableLayoutPanel6.ResumeLayout(false);
            this.tableLayoutPanel9.ResumeLayout(false);
            this.tableLayoutPanel9.PerformLayout();
            this.tableLayoutPanel10.ResumeLayout(false);
            this.tableLayoutPanel10.PerformLayout();
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.tabPage2.ResumeLayout(false);
            this.tableLayoutPanelPhysical.ResumeLayout(false);
            this.tableLayoutPanelPhysical.PerformLayout();
            this.tableLayoutPanelPhysicalOK.ResumeLayout(false);
            this.tableLayoutPanelPhysicalOK.PerformLayout();
            this.ResumeLayout(false);

        }
        /// <summary>
        /// Container that owns toolTip1, which is created with it, so Dispose releases the tooltip
        /// along with it.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox EditName;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TextBox EditDescription;
        private System.Windows.Forms.Label label3;
        /// <summary>
        /// Bound in InitializeDataValue to the provider's class type table, showing column "name"
        /// and returning column "value" as the selected ClassType number.
        /// </summary>
        private System.Windows.Forms.ComboBox ComboType;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel3;
        private System.Windows.Forms.Button button1;
        private System.Windows.Forms.Button button2;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Label labelLocking;
        private System.Windows.Forms.Label labelLongTrans;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
        private System.Windows.Forms.RadioButton RadioAbstractYes;
        private System.Windows.Forms.RadioButton RadioAbstractNo;
        /// <summary>
        /// Bound to the table built in AddAllClassAndSelect; its value is a "schema.class" name, or
        /// "" for the blank first row.
        /// </summary>
        private System.Windows.Forms.ComboBox ComboBaseClass;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.TabPage tabPage1;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel8;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel5;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel6;
        private System.Windows.Forms.Button button3;
        private System.Windows.Forms.Button button4;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel9;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel10;
        /// <summary>
        /// Flat list of the class's data properties; checked nodes are identifier properties, and
        /// the node order is the key order read by GetIdentifierFromTree.
        /// </summary>
        private System.Windows.Forms.TreeView identifier;
        private System.Windows.Forms.TabPage tabPage2;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelPhysical;
        private System.Windows.Forms.Label labelTableName;
        private System.Windows.Forms.TextBox textBoxTableName;
        private System.Windows.Forms.Label labelPhysical;
        private System.Windows.Forms.PropertyGrid propertyGridClassPhysical;
        private System.Windows.Forms.Button buttonSetAllToDefault;
        private TableLayoutPanel tableLayoutPanelPhysicalOK;
        private Button buttonPhysicalOK;
        private Button buttonPhysicalCancel;
        private TableLayoutPanel tableLayoutPanel4;
        /// <summary>
        /// Shows clones of the property nodes of the single constraint selected in
        /// comboBoxConstraints; edits here are stored only when SyncConstraint copies them back.
        /// </summary>
        private TreeView constraint;
        private TableLayoutPanel tableLayoutPanel1;
        /// <summary>
        /// Lists constraint names; its Text is the key used to find the matching child of
        /// constraintTreeNode.
        /// </summary>
        private ComboBox comboBoxConstraints;
        private Button buttonNewConstraint;
        private Button buttonDeleteConstraint;
        private ToolTip toolTip1;
        private RadioButton radioYesLocking;
        private RadioButton radioNoLocking;
        private RadioButton radioYesLongTrans;
        private RadioButton radioNoLongTrans;
        private TabControl tabControl1;
        #endregion

        #region public member functions
        /// <summary>
        /// Exposes the OK button of the physical page as the accept button; its Click runs Commit.
        /// </summary>
        public override Button AcceptButton
        {
            get
            {
                return buttonPhysicalOK;
            }
        }

        /// <summary>
        /// Exposes the Cancel button of the physical page as the cancel button; its Click runs
        /// Cancel.
        /// </summary>
        public override Button CancelButton
        {
            get
            {
                return buttonPhysicalCancel;
            }
        }

        /// <summary>
        /// Takes over only the other control's feature reference before the base state; the
        /// controls are not refilled here.
        /// </summary>
        public override void Clone(BaseControl control)
        {
            EditFeatureClass another = (EditFeatureClass)control;
            _feature = another._feature;
            base.Clone(another);
        }
        #endregion

        #region private member functions
        /// <summary>
        /// isCreated is the feature's IsCreated flag. When it is true, name, type, abstract flag,
        /// identifiers, base class and physical fields are locked whatever the provider supports.
        /// Description and new-constraint stay editable if the provider allows schema modification.
        /// </summary>
        private void setControlStatus(bool isCreated)
        {
            bool isModifiable = SchemaEditorForm.ProviderCapabilities.SupportsSchemaModification;
            RadioAbstractYes.Enabled = (isCreated ? false : isModifiable);
            RadioAbstractNo.Enabled = (isCreated ? false : isModifiable);
            button1.Enabled = (isCreated ? false : isModifiable);
            button2.Enabled = (isCreated ? false : isModifiable);
            button3.Enabled = ((isCreated || !SchemaEditorForm.ProviderCapabilities.SupportsUniqueValueConstraints) ? false : isModifiable);
            button4.Enabled = ((isCreated || !SchemaEditorForm.ProviderCapabilities.SupportsUniqueValueConstraints) ? false : isModifiable);
            // Locking and long-transaction choices are always read-only here; only their
            // visibility, set below, follows the provider.
            radioYesLocking.Enabled = false;
            radioNoLocking.Enabled = false;
            radioYesLongTrans.Enabled = false;
            radioNoLongTrans.Enabled = false;
            EditName.Enabled = (isCreated ? false : isModifiable);
            EditDescription.Enabled = isModifiable;
            ComboType.Enabled = (isCreated ? false : isModifiable);
            // A base class can be chosen only when the class has no identifier properties. With
            // one identifier property the combo stays disabled even if inheritance is supported.
            ComboBaseClass.Enabled = (!isCreated && SchemaEditorForm.ProviderCapabilities.SupportsInheritance && (isModifiable != false) && (_feature.IdentifierProperties == null || _feature.IdentifierProperties.Count == 0));
            buttonNewConstraint.Enabled = (!SchemaEditorForm.ProviderCapabilities.SupportsUniqueValueConstraints ? false : isModifiable);
            buttonDeleteConstraint.Enabled = (comboBoxConstraints.Items.Count <= 0 ? false : isModifiable);
            // The reverse rule: identifiers are editable only while the class has no base class,
            // matching ComboBaseClass_SelectedIndexChanged and identifier_AfterCheck.
            identifier.Enabled = (!isCreated && (isModifiable != false) && (_feature.BaseClass.Length == 0));
            constraint.Enabled = (!SchemaEditorForm.ProviderCapabilities.SupportsUniqueValueConstraints ? false : isModifiable);
            labelLocking.Visible = SchemaEditorForm.ProviderCapabilities.SupportLocking;
            radioYesLocking.Visible = SchemaEditorForm.ProviderCapabilities.SupportLocking;
            radioNoLocking.Visible = SchemaEditorForm.ProviderCapabilities.SupportLocking;
            labelLongTrans.Visible = SchemaEditorForm.ProviderCapabilities.SupportLongTransaction;
            radioYesLongTrans.Visible = SchemaEditorForm.ProviderCapabilities.SupportLongTransaction;
            radioNoLongTrans.Visible = SchemaEditorForm.ProviderCapabilities.SupportLongTransaction;
            textBoxTableName.Enabled = isCreated ? false : isModifiable;
            propertyGridClassPhysical.Enabled = isCreated ? false : isModifiable;
            buttonSetAllToDefault.Enabled = isCreated ? false : isModifiable;
        }

        /// <summary>
        /// Writes the table name box into the local settings for the three providers with a
        /// table-name subtype; each cast expects the local copy to be that provider's subtype. When
        /// the feature's settings compare unequal to the local copy, the physical flag is raised on
        /// the control and the copy, and the logical flag is kept.
        /// </summary>
        protected void SaveAndCheckPhysicalIsChanged()
        {
            switch (SchemaEditorForm.ProviderType)
            {
                case SchemaEditorForm.FdoProviderType.Oracle:
                    ((ClassPhysicalSettings4Oracle)_localClassPhysicalSettings).TableName = textBoxTableName.Text;
                    break;
                case SchemaEditorForm.FdoProviderType.MySql:
                    ((ClassPhysicalSettings4MySql)_localClassPhysicalSettings).TableName = textBoxTableName.Text;
                    break;
                case SchemaEditorForm.FdoProviderType.SqlServer:
                    ((ClassPhysicalSettings4SqlServer)_localClassPhysicalSettings).TableName = textBoxTableName.Text;
                    break;
            }
            if (_feature.ClassPhysicalSettings != _localClassPhysicalSettings)
            {
                IsPhysicalMappingChanged = true;
                _localClassPhysicalSettings.IsPhysicalMappingChanged = true;
                SetLogicalOrPhysicalChanged(IsChanged, IsPhysicalMappingChanged);
            }
            
        }

        /// <summary>
        /// Fills every control from _feature. ComboType, ComboBaseClass and the constraint trees
        /// are loaded with their handlers detached or before nodes join a tree, so loading does not
        /// start the edit paths those handlers run.
        /// </summary>
        protected override void InitializeDataValue()
        {
            FeatureClass feature = _feature;
            string name = feature.Name;
            string description = feature.Description;
            ClassType type = feature.Type;
            string baseClassName = null;
            // Qualifies a bare base class name with the class's own schema. In schema "Land",
            // "Parcel" becomes "Land.Parcel", while "Other.Parcel" and "" stay as they are, to
            // match the values in ComboBaseClass.
            if (false == feature.BaseClass.Contains(".") && feature.BaseClass != "")
            {
                baseClassName = feature.Parent.Name + "." + feature.BaseClass;
            }
            else
            {
                baseClassName = feature.BaseClass;
            }
            bool isAbstract = feature.IsAbstract;
            var collection = feature.IdentifierProperties;
            var constraints = feature.UniqueConstraints;
            bool isLocking = feature.IsLock;
            bool isLongTrans = feature.IsLongTrans;

            //fill data
            EditName.MaxLength = SchemaEditorForm.QueryLimit();
            EditName.Text = name;
            EditDescription.Text = description;
            {
                // The handler is detached while binding and selecting, because it marks the class
                // changed and detaches the class definition and its properties from their schema.
                ComboType.SelectedIndexChanged -= ComboType_SelectedIndexChanged;
                ComboType.DataSource = SchemaEditorForm.ProviderCapabilities.ClassTypeTable;
                ComboType.SelectedValue = (int)type;
                ComboType.SelectedIndexChanged += ComboType_SelectedIndexChanged;
            }
            {
                // The edited item's grandparent, whose children are the schemas searched for
                // candidate base classes.
                Item root = SourceItem.Parent.Parent;
                AddAllClassAndSelect(root, feature, type, baseClassName);
            }
            // RadioAbstractNo starts checked; both buttons share tableLayoutPanel2, so checking
            // Yes unchecks No automatically.
            RadioAbstractYes.Checked = isAbstract;
            AddIdentifier(_feature, identifier);
            // Must come before setControlStatus, which enables the delete button from the combo
            // item count that AddConstraint fills.
            AddConstraint(_feature, constraint);
            radioYesLocking.Checked = isLocking;
            radioNoLocking.Checked = !isLocking;
            radioYesLongTrans.Checked = isLongTrans;
            radioNoLongTrans.Checked = !isLongTrans;

            switch (SchemaEditorForm.ProviderType)
            {
                case SchemaEditorForm.FdoProviderType.Oracle:
                    // The grid edits a copy made by CopyFrom, so abandoning the editor leaves the
                    // feature's settings as they were.
                    _localClassPhysicalSettings = ClassPhysicalSettings.CopyFrom(_feature.ClassPhysicalSettings);
                    textBoxTableName.Text = ((ClassPhysicalSettings4Oracle)_localClassPhysicalSettings).TableName;
                    break;
                case SchemaEditorForm.FdoProviderType.MySql:
                    _localClassPhysicalSettings = ClassPhysicalSettings.CopyFrom(_feature.ClassPhysicalSettings);
                    textBoxTableName.Text = ((ClassPhysicalSettings4MySql)_localClassPhysicalSettings).TableName;
                    break;
                case SchemaEditorForm.FdoProviderType.SqlServer:
                    _localClassPhysicalSettings = ClassPhysicalSettings.CopyFrom(_feature.ClassPhysicalSettings);
                    textBoxTableName.Text = ((ClassPhysicalSettings4SqlServer)_localClassPhysicalSettings).TableName;
                    break;
                default:
                    // empty setting, may not be assigned
                    _localClassPhysicalSettings = new ClassPhysicalSettings4Oracle();
                    break;
            }
            // The override page appears only for providers other than those listed, and only when
            // schema overrides are supported. The Count checks keep the page from being removed
            // twice or added twice when the data is reloaded.
            if (SchemaEditorForm.ProviderType == SchemaEditorForm.FdoProviderType.Sdf ||
                SchemaEditorForm.ProviderType == SchemaEditorForm.FdoProviderType.Sqlite ||
                SchemaEditorForm.ProviderType == SchemaEditorForm.FdoProviderType.Shp ||
                SchemaEditorForm.ProviderType == SchemaEditorForm.FdoProviderType.ArcSDE ||
                !SchemaEditorForm.ProviderCapabilities.SupportsSchemaOverrides)
            {
                // hide override page
                if (tabControl1.Controls.Count > 1)
                {
                    tabControl1.Controls.Remove(tabPage2);
                }
            }
            else
            {
                // display override page
                if (tabControl1.Controls.Count == 1)
                {
                    tabControl1.Controls.Add(tabPage2);
                }
            }
            if (_localClassPhysicalSettings != null)
            {
                propertyGridClassPhysical.SelectedObject = _localClassPhysicalSettings;
                // Pending physical changes saved on the settings earlier carry over into the
                // control's flag.
                IsPhysicalMappingChanged = _localClassPhysicalSettings.IsPhysicalMappingChanged;
            }
            setControlStatus(_feature.IsCreated);
        }

        /// <summary>
        /// Builds the base class choices: a blank row with value "", then each class of the same
        /// type from each schema under grandpa, excluding the edited class by its "schema.class"
        /// name. Editing Land.Parcel as a feature class lists Land.Road if it is a feature class
        /// and skips Land.Parcel itself and any class of another type.
        /// </summary>
        private void AddAllClassAndSelect(Item grandpa, FeatureClass cls, ClassType type, string baseClassQualifiedName)
        {
            DataTable classes = new DataTable("BaseClass");
            classes.Columns.Add("name");
            classes.Columns.Add("value");
            //first row is empty class
            DataRow first = classes.NewRow();
            first["name"] = LocalizedStrings.GetString("AssocProperty.EmptyClass");
            first["value"] = "";
            classes.Rows.Add(first);
            foreach (Item uncle in grandpa.Children)
            {
                Schema schema = (Schema)uncle;
                foreach (Item cousin in schema.Children)
                {
                    FeatureClass c = (FeatureClass)cousin;
                    if (cls.Parent.Name + "." + cls.Name != schema.Name + "." + c.Name && type == c.Type)
                    {
                        DataRow row = classes.NewRow();
                        row["name"] = schema.Name + '.' + c.Name;
                        row["value"] = schema.Name + '.' + c.Name;
                        classes.Rows.Add(row);
                    }
                }
            }
            {
                // Detaching the handler keeps the rebind and preselection from marking the class
                // changed or toggling the identifier tree.
                ComboBaseClass.SelectedIndexChanged -= ComboBaseClass_SelectedIndexChanged;
                ComboBaseClass.DataSource = classes;
                ComboBaseClass.SelectedValue = baseClassQualifiedName;
                ComboBaseClass.SelectedIndexChanged += ComboBaseClass_SelectedIndexChanged;
            }
        }

        /// <summary>
        /// Rebuilds the constraint store from feature.UniqueConstraints. Each stored list becomes
        /// one hidden node named "Constraint" plus the counter, whose children are the class's data
        /// properties, checked when the list holds their name. The visible tree is cleared and gets
        /// filled through the combo selection event.
        /// </summary>
        private void AddConstraint(FeatureClass feature, TreeView view)
        {
            // reset constraint
            constraintTreeNode = new TreeNode();
            view.Nodes.Clear();
            // clear constraint combobox
            comboBoxConstraints.Items.Clear();
            foreach (System.Collections.Generic.List<string> pc in feature.UniqueConstraints)
            {
                string constraintName = "Constraint" + constraintCount;
                constraintCount++;
                TreeNode node = new TreeNode(constraintName);
                node.Name = constraintName;
                constraintTreeNode.Nodes.Add(node);
                comboBoxConstraints.Items.Add(node.Text);
                int keyPropertyIndex = 0;
                foreach (Item child in feature.Children)
                {
                    Property p = (Property)child;
                    if (p.PropertyType == PropertyType.PropertyType_DataProperty)
                    {
                        TreeNode n = new TreeNode(p.Name);
                        n.Name = p.Name;
                        n.Text = p.Name;
                        node.Nodes.Add(n);
                        if (pc.Contains(p.Name))
                        {
                            // The key property list and the property list may be ordered differently,
                            // so checked nodes take the key property names in key order.
                            if (keyPropertyIndex < pc.Count)
                            {
                                // With properties A, B, C and constraint [C, A], node A is checked
                                // and renamed C, B stays unchecked, and node C is checked and
                                // renamed A. Reading checked names in tree order gives C, A, the
                                // stored key order.
                                n.Name = pc[keyPropertyIndex];
                                n.Text = pc[keyPropertyIndex];
                                keyPropertyIndex++;
                            }
                            n.Checked = true;
                        }
                        else
                        {
                            n.Checked = false;
                        }
                    }
                }    
            }
            // Deletion needs at least one constraint plus provider support for both unique
            // constraints and schema changes.
            buttonDeleteConstraint.Enabled = comboBoxConstraints.Items.Count > 0
                && SchemaEditorForm.ProviderCapabilities.SupportsUniqueValueConstraints
                && SchemaEditorForm.ProviderCapabilities.SupportsSchemaModification;

            if (comboBoxConstraints.Items.Count <= 0)
            {
                return;
            }

            // The item list was just cleared, so selecting index 0 raises SelectedIndexChanged,
            // which loads the first constraint into the visible tree.
            comboBoxConstraints.SelectedIndex = 0;
        }
        /// <summary>
        /// Fills the identifier tree with one node per data property, checked when it is an
        /// identifier property. Checked is set before the node joins the tree, so
        /// identifier_BeforeCheck cannot cancel loading.
        /// </summary>
        private void AddIdentifier(FeatureClass feature, TreeView view)
        {
            view.Nodes.Clear();
            int keyPropertyIndex = 0;
            foreach (Item child in feature.Children)
            {
                Property p = (Property)child;
                if (p.PropertyType == PropertyType.PropertyType_DataProperty)
                {
                    TreeNode n = new TreeNode(p.Name);
                    n.Name = p.Name;
                    n.Text = p.Name;
                    if (feature.IdentifierProperties.Contains(p.Name))
                    {
                        // The key property list and the property list may be ordered differently,
                        // so checked nodes take the key property names in key order.
                        if (keyPropertyIndex < feature.IdentifierProperties.Count)
                        {
                            // As in AddConstraint, with properties A, B, C and identifiers [C, A]
                            // the checked nodes read C, A in tree order, which keeps the
                            // identifier key order.
                            n.Name = feature.IdentifierProperties[keyPropertyIndex];
                            n.Text = feature.IdentifierProperties[keyPropertyIndex];
                            keyPropertyIndex++;
                        }
                        n.Checked = true;
                    }
                    else
                    {
                        n.Checked = false;
                    }
                    view.Nodes.Add(n);
                }
            }
        }
        /// <summary>
        /// Locks the type choice, then gathers every entry. GetConstraints first stores the visible
        /// constraint's edits. Physical settings are copied into the feature only when flagged, but
        /// the local copy is always passed on. The result is whatever CommitHandle returns.
        /// </summary>
        protected override bool DoCommit()
        {
            ComboType.Enabled = false;
            string name = EditName.Text;
            string desc = EditDescription.Text;
            ClassType type = Type();
            string baseClassName = GetBaseClassQualifiedName();
            bool isAbstract = RadioAbstractYes.Checked;
            bool isLocking = radioYesLocking.Checked;
            bool isLongTrans = radioYesLongTrans.Checked;
            List<string> identifierKeyProperty = GetIdentifierFromTree(identifier);
            List<List<string>> pc = GetConstraints();
            if (IsPhysicalMappingChanged)
            {
                _localClassPhysicalSettings.IsPhysicalMappingChanged = IsPhysicalMappingChanged;
                _feature.ClassPhysicalSettings = ClassPhysicalSettings.CopyFrom(_localClassPhysicalSettings);
            }
            return CommitHandle(name, desc, type, baseClassName, isAbstract,
                identifierKeyProperty, pc, isLocking, isLongTrans, _localClassPhysicalSettings);
        }

        /// <summary>
        /// Runs the checks in order and stops at the first failure. It shows a warning or error,
        /// switches to the tab holding the field and focuses it, then returns false. Special
        /// characters and over-long names are reported only when the feature is not yet created.
        /// </summary>
        protected override bool CheckValidated()
        {
            NameValidatingError nameError = _feature.ValidateName(EditName.Text);

            if (nameError == NameValidatingError.ErrEmpty)
            {
                GMErrorHandler.Instance().HandleWarning(this, LocalizedStrings.GetString("EditFeatureClass.EmptyName"));
                tabControl1.SelectedIndex = 0;
                EditName.Focus();
                return false;
            }
           // For shape files, a name containing any character from Path.GetInvalidFileNameChars,
           // such as '*' on Windows, is treated as a special-character error.
           if (SchemaEditorForm.ProviderType == SchemaEditorForm.FdoProviderType.Shp)
           {
               char[] invalidFileNameChars = Path.GetInvalidFileNameChars();
               foreach (var invalidFileNameChar in invalidFileNameChars)
               {
                   if (EditName.Text.Contains(invalidFileNameChar.ToString()))
                   {
                       nameError = NameValidatingError.ErrSpecialCharacter;
                       break;
                   }
               }
           }

           if (!_feature.IsCreated && NameValidatingError.ErrSpecialCharacter == nameError)
            {
                GMErrorHandler.Instance().HandleError(this, LocalizedStrings.GetString("SchemaEditor.InvalidCharacters"));
                tabControl1.SelectedIndex = 0;
                EditName.Focus();
                return false;
            }
            //find same names, except itself
            foreach (Item child in _feature.Parent.Children)
            {
                FeatureClass feature = (FeatureClass)child;
                if (!feature.Equals(_feature) && feature.Name.Equals(EditName.Text))
                {
                    GMErrorHandler.Instance().HandleWarning(this, LocalizedStrings.GetString("EditFeatureClass.ConflictName"));
                    tabControl1.SelectedIndex = 0;
                    EditName.Focus();
                    return false;
                }
            }
            if (!_feature.IsCreated && NameValidatingError.ErrTooLong == nameError)
            {
                string message = LocalizedStrings.GetString("SchemaElement.NameTooLong");
                // The limit shown is the fixed number 200, and the current value is the trimmed
                // name length.
                message = message.Replace("$(MAXVALUE)", "" + 200);
                message = message.Replace("$(CURRENTVALUE)", "" + EditName.Text.Trim().Length);
                GMErrorHandler.Instance().HandleWarning(this, message);
                tabControl1.SelectedIndex = 0;
                EditName.Focus();
                return false;
            }

            if (_feature.Description == null)
            {
                // A null description is normalised to "" so the comparison below cannot fail on
                // null.
                _feature.Description = "";
            }
            bool isDescriptionChanged = !_feature.Description.Equals(EditDescription.Text);
            if (DescValidatingError.ErrTooLong == _feature.ValidateDesc(EditDescription.Text))
            {
                // Equivalent to "not created, or description changed": a created class keeps its
                // stored over-long description until the user edits it.
                if (!_feature.IsCreated || (_feature.IsCreated && (true == isDescriptionChanged)))
                {
                    string hasError = LocalizedStrings.GetString("SchemaElement.DescTooLong");
                    hasError = hasError.Replace("$(MAXVALUE)", "255");
                    hasError = hasError.Replace("$(CURRENTVALUE)", "" + EditDescription.Text.Trim().Length);
                    GMErrorHandler.Instance().HandleWarning(this, hasError);
                    tabControl1.SelectedIndex = 0;
                    EditDescription.Focus();
                    return false;
                }
            }

            if (IsPhysicalMappingChanged)
            {
                // The table name is checked only when physical mapping is flagged and the box is
                // not blank; a failure switches to tab 1, the physical page.
                if (textBoxTableName.Text.Trim().Length > 0)
                {
                    nameError = _feature.ValidatePhysicalElementName(textBoxTableName.Text);
                    if (NameValidatingError.ErrTooLong == nameError)
                    {
                        string hasError = LocalizedStrings.GetString("PhysicalMappingElement.FeatureClass.NameTooLong");
                        hasError = hasError.Replace("$(MAXVALUE)", "" + _feature.PHYSICAL_MAX_NAME);
                        hasError = hasError.Replace("$(CURRENTVALUE)", "" + textBoxTableName.Text.Trim().Length);
                        hasError = hasError.Replace("$(ELEMENT)", EditName.Text);
                        GMErrorHandler.Instance().HandleWarning(this, hasError);
                        tabControl1.SelectedIndex = 1;
                        textBoxTableName.Focus();
                        return false;
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Falls back to ClassType_Class when the combo has no selection.
        /// </summary>
        private OSGeo.FDO.Schema.ClassType Type()
        {
            if (null != ComboType.SelectedValue)
            {
                return (ClassType)ComboType.SelectedValue;
            }
            return ClassType.ClassType_Class;
        }

        /// <summary>
        /// Returns "" when nothing is selected, the same value as the blank row.
        /// </summary>
        private string GetBaseClassQualifiedName()
        {
            if (null != ComboBaseClass.SelectedValue)
            {
                return (string)ComboBaseClass.SelectedValue;
            }
            return "";
        }
        /// <summary>
        /// Reads a two-level tree: each top node is one constraint, and its checked children give
        /// the property names. Constraints with no checked property are left out.
        /// </summary>
        private List<List<string>> GetConstraintFromTree(TreeView view)
        {
            List<List<string>> pc = new List<List<string>>();
            foreach (TreeNode parent in view.Nodes)
            {
                List<string> current = new List<string>();
                foreach (TreeNode child in parent.Nodes)
                {
                    if (child.Checked)
                    {
                        current.Add(child.Name);
                    }
                }
                if (current.Count > 0)
                {
                    pc.Add(current);
                }
            }
            return pc;
        }
        /// <summary>
        /// Stores the visible tree into the constraint named in the combo first, so unsynced edits
        /// are included. lastEditConstraint is then cleared so later navigation does not save that
        /// copy again. Empty constraints are left out, and names come from node Name, which holds
        /// the key-ordered names.
        /// </summary>
        private List<List<string>> GetConstraints()
        {
            // sync last constraint
            SyncConstraint(comboBoxConstraints.Text);
            lastEditConstraint = string.Empty;
            List<List<string>> pc = new List<List<string>>();
            foreach (TreeNode parent in constraintTreeNode.Nodes)
            {
                List<string> current = new List<string>();
                foreach (TreeNode child in parent.Nodes)
                {
                    if (child.Checked)
                    {
                        current.Add(child.Name);
                    }
                }
                if (current.Count > 0)
                {
                    pc.Add(current);
                }
            }
            return pc;
        }
        /// <summary>
        /// Returns checked node names in tree order, so moving nodes with button1 or button2
        /// changes the identifier key order.
        /// </summary>
        private List<string> GetIdentifierFromTree(TreeView view)
        {
            List<string> col = new List<string>();
            foreach (TreeNode n in view.Nodes)
            {
                if (n.Checked)
                {
                    col.Add(n.Name);
                }
            }
            return col;
        }
        #endregion

        #region event handlers
        void button5_Click(object sender, EventArgs e)
        {
            this.Commit();
        }
        void button6_Click(object sender, EventArgs e)
        {
            this.Cancel();
        }
        void EditName_TextChanged(object sender, EventArgs e)
        {
            // Name edits mark the logical part changed and keep the current physical flag; the
            // other simple edit handlers below follow the same rule.
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }
        void EditDescription_TextChanged(object sender, EventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }

        /// <summary>
        /// Changing the type marks the class changed and detaches its class definition from the
        /// parent schema. It then removes each property definition from its owning FDO class,
        /// whichever of the two class kinds owns it. Finally it rebuilds the base class list for
        /// the new type.
        /// </summary>
        private void ComboType_SelectedIndexChanged(object sender, EventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
            ClassType type = (OSGeo.FDO.Schema.ClassType)ComboType.SelectedValue;
            //remove me if another type was chosen
            {
                FeatureClass schemaFeature = _feature;
                ClassDefinition def = (ClassDefinition)schemaFeature;
                if (null != def.Parent)
                {
                    FeatureSchema parent = (FeatureSchema)def.Parent;
                    parent.Classes.Remove(def);
                }
            }
            // also remove the properties from their classes
            foreach (Item property in _feature.Children)
            {
                Property currentSchemaProperty = (Property)property;
                PropertyDefinition def = (PropertyDefinition)currentSchemaProperty;
                if (null != def.Parent)
                {
                    if (def.Parent is OSGeo.FDO.Schema.FeatureClass)
                    {
                        OSGeo.FDO.Schema.FeatureClass parent = (OSGeo.FDO.Schema.FeatureClass)def.Parent;
                        parent.Properties.Remove(def);
                    }
                    else if (def.Parent is OSGeo.FDO.Schema.Class)
                    {
                        OSGeo.FDO.Schema.Class parent = (OSGeo.FDO.Schema.Class)def.Parent;
                        parent.Properties.Remove(def);
                    }
                }
            }
            // The stored base class is qualified as in InitializeDataValue; a base class of
            // another type is absent from the rebuilt list.
            AddAllClassAndSelect(_feature.Parent.Parent, _feature, type, (_feature.BaseClass.Contains(".") || _feature.BaseClass == "") ? _feature.BaseClass : _feature.Parent.Name + "." + _feature.BaseClass);
        }

        /// <summary>
        /// A selected value containing "." names a real base class, so identifiers are locked. The
        /// blank row "" unlocks them unless the class is created or the provider forbids schema
        /// changes.
        /// </summary>
        private void ComboBaseClass_SelectedIndexChanged(object sender, EventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
            if (null != ComboBaseClass.SelectedValue && ComboBaseClass.SelectedValue.ToString().IndexOf(".") != -1)
            {
                identifier.Enabled = false;
            }
            else
            {
                bool isModifiable = SchemaEditorForm.ProviderCapabilities.SupportsSchemaModification;
                identifier.Enabled = (_feature.IsCreated ? false : isModifiable);
            }
        }

        private void RadioAbstractYes_CheckedChanged(object sender, EventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }

        private void RadioAbstractNo_CheckedChanged(object sender, EventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }

        private void ListIdentify_SelectedIndexChanged(object sender, EventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }

        /// <summary>
        /// Moves the selected identifier one place up. A node at index 2 is removed and reinserted
        /// at 1, and index 0 is left alone. Reselecting and focusing keep the moved node
        /// highlighted.
        /// </summary>
        private void button1_Click(object sender, EventArgs e)
        {
            if (null != identifier.SelectedNode)
            {
                int index = identifier.SelectedNode.Index;
                if (index > 0 && index < identifier.Nodes.Count)
                {
                    TreeNode swap = identifier.SelectedNode;
                    identifier.Nodes.Remove(swap);
                    identifier.Nodes.Insert(index - 1, swap);
                    identifier.SelectedNode = swap;
                    identifier.Focus();
                    SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
                }
            }
        }

        /// <summary>
        /// Moves the selected identifier one place down; the last node, at Count - 1, is left
        /// alone.
        /// </summary>
        private void button2_Click(object sender, EventArgs e)
        {
            if (null != identifier.SelectedNode)
            {
                int index = identifier.SelectedNode.Index;
                if (index >= 0 && index < identifier.Nodes.Count - 1)
                {
                    TreeNode swap = identifier.SelectedNode;
                    identifier.Nodes.Remove(swap);
                    identifier.Nodes.Insert(index + 1, swap);
                    identifier.SelectedNode = swap;
                    identifier.Focus();
                    SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
                }
            }
        }

        private void ListConstraint_SelectedIndexChanged(object sender, EventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }

        /// <summary>
        /// Reorders property nodes of the visible constraint; the new order reaches the store when
        /// SyncConstraint copies the tree back.
        /// </summary>
        private void button3_Click(object sender, EventArgs e)
        {
            if (null != constraint.SelectedNode)
            {
                int index = constraint.SelectedNode.Index;
                if (index > 0 && index < constraint.Nodes.Count)
                {
                    TreeNode swap = constraint.SelectedNode;
                    constraint.Nodes.Remove(swap);
                    constraint.Nodes.Insert(index - 1, swap);
                    constraint.SelectedNode = swap;
                    constraint.Focus();
                    SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
                }
            }
        }

        private void button4_Click(object sender, EventArgs e)
        {
            if (null != constraint.SelectedNode)
            {
                int index = constraint.SelectedNode.Index;
                if (index >= 0 && index < constraint.Nodes.Count - 1)
                {
                    TreeNode swap = constraint.SelectedNode;
                    constraint.Nodes.Remove(swap);
                    constraint.Nodes.Insert(index + 1, swap);
                    constraint.SelectedNode = swap;
                    constraint.Focus();
                    SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
                }
            }
        }
        /// <summary>
        /// Blocks check changes for created classes or providers without schema modification, even
        /// while the tree is enabled.
        /// </summary>
        private void identifier_BeforeCheck(object sender, TreeViewCancelEventArgs e)
        {
            if (_feature.IsCreated || !SchemaEditorForm.ProviderCapabilities.SupportsSchemaModification)
            {
                e.Cancel = true;
            }
        }
        private void identifier_AfterCheck(object sender, TreeViewEventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
            bool isModifiable = SchemaEditorForm.ProviderCapabilities.SupportsSchemaModification;
            bool isChecked = false;
            foreach (TreeNode n in identifier.Nodes)
            {
                isChecked = isChecked || n.Checked;
            }
            // The reverse of the base class rule: once any identifier is checked, no base class
            // can be chosen.
            ComboBaseClass.Enabled = (_feature.IsCreated ? false : SchemaEditorForm.ProviderCapabilities.SupportsInheritance && (isModifiable != false) && (false == isChecked));
        }
        private void constraint_BeforeCheck(object sender, TreeViewCancelEventArgs e)
        {
            // Blocks constraint edits unless the provider supports both unique constraints and
            // schema modification.
            if (!SchemaEditorForm.ProviderCapabilities.SupportsUniqueValueConstraints || !SchemaEditorForm.ProviderCapabilities.SupportsSchemaModification)
            {
                e.Cancel = true;
            }
        }
        private void constraint_AfterCheck(object sender, TreeViewEventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }
        /// <summary>
        /// Creates a constraint named with the localized prefix plus the counter, holding every
        /// data property unchecked, and adds it to the store and the combo. Selecting it navigates
        /// there, which first saves the constraint shown before. Here the delete button's state
        /// depends only on the item count.
        /// </summary>
        private void buttonNewConstraint_Click(object sender, EventArgs e)
        {
            string constraintName = LocalizedStrings.GetString("EditFeatureClass.ConstraintDefaultPrefix") + constraintCount;
            constraintCount++;
            TreeNode node = new TreeNode(constraintName);
            node.Name = constraintName;
            foreach (Item child in _feature.Children)
            {
                Property p = (Property)child;
                if (p.PropertyType == PropertyType.PropertyType_DataProperty)
                {
                    TreeNode n = new TreeNode(p.Name);
                    n.Name = p.Name;
                    n.Checked = false;
                    node.Nodes.Add(n);
                }
            }
            constraintTreeNode.Nodes.Add(node);
            comboBoxConstraints.Items.Add(constraintName);
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
            comboBoxConstraints.SelectedIndex = comboBoxConstraints.Items.IndexOf(constraintName);
            buttonDeleteConstraint.Enabled = comboBoxConstraints.Items.Count > 0;
        }
        /// <summary>
        /// Looks only among direct children of the hidden root and acts only when exactly one node
        /// has that name. It replaces that node's children with clones of the visible tree, so the
        /// visible checks and order become the stored state.
        /// </summary>
        private void SyncConstraint(String constraintName)
        {
            if (null != constraintName)
            {
                TreeNode[] nodes = constraintTreeNode.Nodes.Find(constraintName, false);
                if (1 == nodes.Length)
                {
                    TreeNode node = nodes[0];
                    // clear/sync the node
                    node.Nodes.Clear();
                    foreach (TreeNode child in constraint.Nodes)
                    {
                        node.Nodes.Add((TreeNode)child.Clone());
                    }
                }
            }
        }
        /// <summary>
        /// The previously shown constraint is saved before the visible tree is cleared, or its
        /// edits would be lost. Clones are loaded because a TreeNode can belong to one collection
        /// at a time, and because edits must not reach the store until synced.
        /// </summary>
        private void NavigateToConstraint(String constraintName)
        {
            TreeNode[] nodes = constraintTreeNode.Nodes.Find(constraintName, false);
            if (1 == nodes.Length)
            {
                SyncConstraint(lastEditConstraint);
                constraint.Nodes.Clear();
                // load it from saved node
                foreach (TreeNode child in nodes[0].Nodes)
                {
                    constraint.Nodes.Add((TreeNode)child.Clone());
                }
                lastEditConstraint = constraintName;
            }
        }
        private void comboBoxConstraints_SelectedIndexChanged(object sender, EventArgs e)
        {
            // With a DropDownList combo, Text is the selected item's name, which is the key of the
            // stored node.
            NavigateToConstraint(comboBoxConstraints.Text);
        }
        private void buttonDeleteConstraint_Click(object sender, EventArgs e)
        {
            // The name is read before RemoveAt, since removal changes the combo's Text. The
            // visible tree and lastEditConstraint are cleared so the deleted constraint is not
            // synced back. The same index is reselected, or the last one: deleting index 2 of 3
            // selects index 1.
            int index = comboBoxConstraints.SelectedIndex;
            if (index >= 0 && index < comboBoxConstraints.Items.Count)
            {
                string constraintName = comboBoxConstraints.Text;
                comboBoxConstraints.Items.RemoveAt(index);
                SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
                TreeNode[] nodes = constraintTreeNode.Nodes.Find(constraintName, false);
                foreach (TreeNode node in nodes)
                {
                    constraintTreeNode.Nodes.Remove(node);
                }
                constraint.Nodes.Clear();
                lastEditConstraint = string.Empty;
                buttonDeleteConstraint.Enabled = comboBoxConstraints.Items.Count > 0;
                if (comboBoxConstraints.Items.Count > 0)
                {
                    if (index > (comboBoxConstraints.Items.Count - 1))
                    {
                        index = comboBoxConstraints.Items.Count - 1;
                    }
                    comboBoxConstraints.SelectedIndex = index;
                }
            }
        }

        private void tableLayoutPanel4_Paint(object sender, PaintEventArgs e)
        {

        }

        private void textBoxTableName_TextChanged(object sender, EventArgs e)
        {
            // Each table name keystroke is written into the local settings and checked for a
            // physical change.
            SaveAndCheckPhysicalIsChanged();
        }

        private void tabControl1_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (1 == tabControl1.SelectedIndex)
            {
                return;
            }
            bool isEnabled = buttonPhysicalOK.Enabled;
            AcceptButton.Enabled = isEnabled;
        }

        private void buttonPhysicalOK_Click(object sender, EventArgs e)
        {
            this.Commit();
        }

        private void buttonPhysicalCancel_Click(object sender, EventArgs e)
        {
            this.Cancel();
        }

        private void propertyGridClassPhysical_PropertyValueChanged(object s, PropertyValueChangedEventArgs e)
        {
            // Grid edits act directly on the local settings object; this records them as a
            // possible physical change.
            SaveAndCheckPhysicalIsChanged();
        }

        private void radioYesLocking_CheckedChanged(object sender, EventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }

        private void radioYesLongTrans_CheckedChanged(object sender, EventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }

        private void radioNoButton_CheckedChanged(object sender, EventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }

        private void radioNoLongTrans_CheckedChanged(object sender, EventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged);
        }

        private void buttonSetAllToDefault_Click(object sender, EventArgs e)
        {
            // Replaces the local settings with defaults and resets the table name to the class
            // name. The explicit call afterwards runs the save and check even when the table name
            // text did not change and so raised no TextChanged.
            _localClassPhysicalSettings = ClassPhysicalSettings.GetDefaultClassPhysicalSettings();
            propertyGridClassPhysical.SelectedObject = _localClassPhysicalSettings;
            textBoxTableName.Text = EditName.Text;
            SaveAndCheckPhysicalIsChanged();
        }
        private void tabControl1_Selected(object sender, TabControlEventArgs e)
        {
        }
        #endregion
    }
}
