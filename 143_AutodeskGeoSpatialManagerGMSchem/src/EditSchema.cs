/*
 * A panel for editing a schema's name and description. The constructor builds the controls, fills
 * them from the source item, and enables them according to the provider's capabilities and whether
 * the schema already exists. Typing in either box flags a change. CheckValidated tests the name
 * against the data store name, the schema's own rules and the sibling schemas, and tests the
 * description length. DoCommit passes the two texts to the base class's CommitHandle.
 */
using System;
using System.Windows.Forms;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class EditSchema : BaseControl
    {
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox EditName;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TextBox EditDescription;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;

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

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(EditSchema));
            this.label1 = new System.Windows.Forms.Label();
            this.EditName = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.EditDescription = new System.Windows.Forms.TextBox();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // EditName
            // 
            resources.ApplyResources(this.EditName, "EditName");
            this.EditName.Name = "EditName";
            this.EditName.TextChanged += new System.EventHandler(this.EditName_TextChanged);
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // EditDescription
            // 
            resources.ApplyResources(this.EditDescription, "EditDescription");
            this.EditDescription.Name = "EditDescription";
            this.EditDescription.TextChanged += new System.EventHandler(this.EditDescription_TextChanged);
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.EditDescription, 0, 4);
            this.tableLayoutPanel1.Controls.Add(this.label2, 0, 3);
            this.tableLayoutPanel1.Controls.Add(this.EditName, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.label1, 0, 1);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // EditSchema
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "EditSchema";
            resources.ApplyResources(this, "$this");
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion

        #region Local fields
        /// <summary>
        /// The schema being edited. The same object is given to the base class as the source item.
        /// </summary>
        private Schema _schema;
        #endregion


        public EditSchema(SchemaEditorForm mainForm, Schema schema, Action.RollbackHandler rollback, Action.CommitHandler commit, bool isCreating)
            : base(mainForm, schema, null, rollback, commit)
        {
            _schema = schema;
            // The controls must exist before InitializeDataValue writes to them.
            InitializeComponent();

            InitializeDataValue();

            // Passes isCreating in the position where the text-change handlers pass true.
            SetLogicalOrPhysicalChanged(isCreating, IsPhysicalMappingChanged);
        }

        public override void Clone(BaseControl control)
        {
            // Copies the schema reference before the base class copies its own state.
            _schema = ((EditSchema)control)._schema;

            base.Clone(control);
        }

        protected override void InitializeDataValue()
        {
            // The name length is capped at the value returned by SchemaEditorForm.QueryLimit.
            EditName.MaxLength = SchemaEditorForm.QueryLimit();
            
            EditName.Text = SourceItem.Name;
            EditDescription.Text = SourceItem.Description;

            setControlStatus(_schema.IsCreated);
        }

        private void setControlStatus(bool isCreated)
        {
            // readOnly holds whether the provider supports schema modification and is used as an
            // enabled flag. The description box follows it directly, and the name box is also
            // disabled once the schema is created.
            bool readOnly = SchemaEditorForm.ProviderCapabilities.SupportsSchemaModification;
            EditName.Enabled = isCreated ? false : readOnly;
            EditDescription.Enabled = readOnly;
        }

        protected override bool DoCommit() {
            string name = EditName.Text;
            string desc = EditDescription.Text;

            return base.CommitHandle(name, desc);
        }

        protected override bool CheckValidated() {
            NameValidatingError errorName = _schema.ValidateName(EditName.Text);
            // The comparison uses the trimmed name, so a schema cannot take the data store's name
            // even with surrounding spaces.
            if (MainForm.DatastoreName == EditName.Text.Trim()) {
                GMErrorHandler.Instance().HandleError(this, LocalizedStrings.GetString("SchemaEditor.NameConflict"));
                EditName.Focus();
                return false;
            }
            if (errorName == NameValidatingError.ErrEmpty) {
                GMErrorHandler.Instance().HandleWarning(this, LocalizedStrings.GetString("EditSchema.EmptyName"));
                EditName.Focus();
                return false;
            }
            // Special-character and length errors on the name are reported only for a schema that
            // is not yet created. For a created schema the name box is disabled.
            if ((!_schema.IsCreated) && (errorName == NameValidatingError.ErrSpecialCharacter) ) {
                GMErrorHandler.Instance().HandleError(this, LocalizedStrings.GetString("SchemaEditor.InvalidCharacters"));
                EditName.Focus();
                return false;
            }
            if ((!_schema.IsCreated) && (errorName == NameValidatingError.ErrTooLong)) {
                string errMsg = LocalizedStrings.GetString("SchemaElement.NameTooLong");
                // The message placeholders receive the fixed limit of 30 and the trimmed length.
                // For example, a 34-character name produces the values 30 and 34.
                errMsg = errMsg.Replace("$(MAXVALUE)", "" + 30);
                errMsg = errMsg.Replace("$(CURRENTVALUE)", "" + EditName.Text.Trim().Length);
                GMErrorHandler.Instance().HandleWarning(this, errMsg);
                EditName.Focus();
                return false;
            }

            // A null description is replaced with an empty string so that the Equals call below
            // cannot throw.
            if (_schema.Description == null) _schema.Description = "";
            bool isModifingDesc = (!_schema.Description.Equals(EditDescription.Text));

            if (_schema.ValidateDesc(EditDescription.Text) == DescValidatingError.ErrTooLong) {
                // For an existing schema, an overlong description blocks the commit only if the
                // user changed it, so a stored long description can be kept as it is.
                if ((!_schema.IsCreated) || (_schema.IsCreated && isModifingDesc == true)) {
                    string errMsg = LocalizedStrings.GetString("SchemaElement.DescTooLong");
                    errMsg = errMsg.Replace("$(MAXVALUE)", "" + 255);
                    errMsg = errMsg.Replace("$(CURRENTVALUE)", "" + EditDescription.Text.Trim().Length);
                    GMErrorHandler.Instance().HandleWarning(this, errMsg);
                    EditDescription.Focus();
                    return false;
                }
            }

            // Compares the name case-insensitively against every sibling except this schema. For
            // example, Roads clashes with an existing ROADS.
            foreach (Item item in _schema.Parent.Children) {
                if (_schema != item && string.Compare(EditName.Text, item.Name, true) == 0) {
                    GMErrorHandler.Instance().HandleError(this, LocalizedStrings.GetString("SchemaEditor.NameConflict"));
                    EditName.Focus();
                    return false;
                }
            }

            return true;
        }
        
        private void button1_Click(object sender, System.EventArgs e)
        {
            Commit();
        }
        
        private void button2_Click(object sender, System.EventArgs e)
        {
            Cancel();
        }

        /// <summary>
        /// Any edit to the name or the description marks the panel as changed.
        /// </summary>
        private void EditName_TextChanged(object sender, System.EventArgs e)
        {
            SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged); 
        }

        private void EditDescription_TextChanged(object sender, System.EventArgs e)
        {
			SetLogicalOrPhysicalChanged(true, IsPhysicalMappingChanged); 
        }
    }
}
