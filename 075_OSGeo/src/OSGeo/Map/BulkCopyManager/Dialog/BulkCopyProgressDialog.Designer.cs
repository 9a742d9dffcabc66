namespace OSGeo.Map.BulkCopyManager.Dialog
{
    partial class BulkCopyProgressDialog
    {
        private System.ComponentModel.IContainer components = null;

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BulkCopyProgressDialog));
            this.label1 = new System.Windows.Forms.Label();
            this.btnCancel = new System.Windows.Forms.Button();
            this.picBoxProgress = new System.Windows.Forms.PictureBox();
            this.panelApplySchema = new System.Windows.Forms.Panel();
            this.labApplySchema = new System.Windows.Forms.Label();
            this._tlpMain = new System.Windows.Forms.TableLayoutPanel();
            this.panel1 = new System.Windows.Forms.Panel();
            this.panelCopyProgress = new System.Windows.Forms.Panel();
            ((System.ComponentModel.ISupportInitialize)(this.picBoxProgress)).BeginInit();
            this.panelApplySchema.SuspendLayout();
            this._tlpMain.SuspendLayout();
            this.panel1.SuspendLayout();
            this.panelCopyProgress.SuspendLayout();
            this.SuspendLayout();
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Cursor = System.Windows.Forms.Cursors.Default;
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // picBoxProgress
            // 
            resources.ApplyResources(this.picBoxProgress, "picBoxProgress");
            this.picBoxProgress.Name = "picBoxProgress";
            this.picBoxProgress.TabStop = false;
            this.picBoxProgress.Paint += new System.Windows.Forms.PaintEventHandler(this.picBoxProgress_Paint);
            // 
            // panelApplySchema
            // 
            this.panelApplySchema.Controls.Add(this.labApplySchema);
            resources.ApplyResources(this.panelApplySchema, "panelApplySchema");
            this.panelApplySchema.Name = "panelApplySchema";
            // 
            // labApplySchema
            // 
            resources.ApplyResources(this.labApplySchema, "labApplySchema");
            this.labApplySchema.Name = "labApplySchema";
            // 
            // _tlpMain
            // 
            resources.ApplyResources(this._tlpMain, "_tlpMain");
            this._tlpMain.Controls.Add(this.btnCancel, 2, 2);
            this._tlpMain.Controls.Add(this.panel1, 1, 1);
            this._tlpMain.Name = "_tlpMain";
            this._tlpMain.SetColumnSpan(this.panel1, 2);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.panelCopyProgress);
            this.panel1.Controls.Add(this.panelApplySchema);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // panelCopyProgress
            // 
            this.panelCopyProgress.Controls.Add(this.label1);
            this.panelCopyProgress.Controls.Add(this.picBoxProgress);
            resources.ApplyResources(this.panelCopyProgress, "panelCopyProgress");
            this.panelCopyProgress.Name = "panelCopyProgress";
            // 
            // BulkCopyProgressDialog
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ControlBox = false;
            this.Controls.Add(this._tlpMain);
            this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "BulkCopyProgressDialog";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.Shown += new System.EventHandler(this.BulkCopyProgressDialog_Shown);
            this.Load += new System.EventHandler(this.BulkCopyProgressDialog_Load);
            ((System.ComponentModel.ISupportInitialize)(this.picBoxProgress)).EndInit();
            this.panelApplySchema.ResumeLayout(false);
            this.panelApplySchema.PerformLayout();
            this._tlpMain.ResumeLayout(false);
            this._tlpMain.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.panelCopyProgress.ResumeLayout(false);
            this.panelCopyProgress.PerformLayout();
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.PictureBox picBoxProgress;
        private System.Windows.Forms.Panel panelApplySchema;
        private System.Windows.Forms.Label labApplySchema;
        private System.Windows.Forms.TableLayoutPanel _tlpMain;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panelCopyProgress;
    }
}
