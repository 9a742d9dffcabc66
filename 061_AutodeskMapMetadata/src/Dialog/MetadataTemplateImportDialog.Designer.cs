namespace Autodesk.Map.Metadata.Dialog
{
    partial class MetadataTemplateImportDialog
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MetadataTemplateImportDialog));
            this._labName = new System.Windows.Forms.Label();
            this._labPath = new System.Windows.Forms.Label();
            this._txtPath = new System.Windows.Forms.TextBox();
            this._btnFileBrowser = new System.Windows.Forms.Button();
            this._btnOK = new System.Windows.Forms.Button();
            this._btnCancel = new System.Windows.Forms.Button();
            this._cbbName = new System.Windows.Forms.ComboBox();
            this.SuspendLayout();
            // 
            // _labName
            // 
            resources.ApplyResources(this._labName, "_labName");
            this._labName.Name = "_labName";
            // 
            // _labPath
            // 
            resources.ApplyResources(this._labPath, "_labPath");
            this._labPath.Name = "_labPath";
            // 
            // _txtPath
            // 
            resources.ApplyResources(this._txtPath, "_txtPath");
            this._txtPath.Name = "_txtPath";
            // 
            // _btnFileBrowser
            // 
            resources.ApplyResources(this._btnFileBrowser, "_btnFileBrowser");
            this._btnFileBrowser.Name = "_btnFileBrowser";
            this._btnFileBrowser.UseVisualStyleBackColor = true;
            this._btnFileBrowser.Click += new System.EventHandler(this._btnFileBrowser_Click);
            // 
            // _btnOK
            // 
            resources.ApplyResources(this._btnOK, "_btnOK");
            this._btnOK.Name = "_btnOK";
            this._btnOK.UseVisualStyleBackColor = true;
            this._btnOK.Click += new System.EventHandler(this._btnOK_Click);
            // 
            // _btnCancel
            // 
            this._btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this._btnCancel, "_btnCancel");
            this._btnCancel.Name = "_btnCancel";
            this._btnCancel.UseVisualStyleBackColor = true;
            this._btnCancel.Click += new System.EventHandler(this._btnCancel_Click);
            // 
            // _cbbName
            // 
            this._cbbName.FormattingEnabled = true;
            resources.ApplyResources(this._cbbName, "_cbbName");
            this._cbbName.Name = "_cbbName";
            // 
            // MetadataTemplateImportDialog
            // 
            this.AcceptButton = this._btnOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this._btnCancel;
            this.Controls.Add(this._cbbName);
            this.Controls.Add(this._btnCancel);
            this.Controls.Add(this._btnOK);
            this.Controls.Add(this._btnFileBrowser);
            this.Controls.Add(this._txtPath);
            this.Controls.Add(this._labPath);
            this.Controls.Add(this._labName);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Name = "MetadataTemplateImportDialog";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label _labName;
        private System.Windows.Forms.Label _labPath;
        private System.Windows.Forms.TextBox _txtPath;
        private System.Windows.Forms.Button _btnFileBrowser;
        private System.Windows.Forms.Button _btnOK;
        private System.Windows.Forms.Button _btnCancel;
        private System.Windows.Forms.ComboBox _cbbName;
    }
}
