namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    partial class StringsPickerEditorControl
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(StringsPickerEditorControl));
            this.stringListBox = new System.Windows.Forms.CheckedListBox();
            this.SuspendLayout();
            // 
            // stringListBox
            // 
            resources.ApplyResources(this.stringListBox, "stringListBox");
            this.stringListBox.FormattingEnabled = true;
            this.stringListBox.Name = "stringListBox";
            // 
            // StringsPickerEditorControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.stringListBox);
            this.Name = "StringsPickerEditorControl";
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.CheckedListBox stringListBox;
    }
}
