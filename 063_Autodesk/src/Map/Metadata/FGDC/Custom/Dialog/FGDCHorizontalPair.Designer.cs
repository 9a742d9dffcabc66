namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    partial class FGDCHorizontalPair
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

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FGDCHorizontalPair));
            this.labelabsres = new System.Windows.Forms.Label();
            this.labelordres = new System.Windows.Forms.Label();
            this.textBoxabsres = new System.Windows.Forms.TextBox();
            this.textBoxordres = new System.Windows.Forms.TextBox();
            this.SuspendLayout();
            // 
            // labelabsres
            // 
            resources.ApplyResources(this.labelabsres, "labelabsres");
            this.labelabsres.Name = "labelabsres";
            // 
            // labelordres
            // 
            resources.ApplyResources(this.labelordres, "labelordres");
            this.labelordres.Name = "labelordres";
            // 
            // textBoxabsres
            // 
            resources.ApplyResources(this.textBoxabsres, "textBoxabsres");
            this.textBoxabsres.Name = "textBoxabsres";
            this.textBoxabsres.TextChanged += new System.EventHandler(this.textBoxabsres_TextChanged);
            this.textBoxabsres.Enter += new System.EventHandler(this.textBoxabsres_Enter);
            // 
            // textBoxordres
            // 
            resources.ApplyResources(this.textBoxordres, "textBoxordres");
            this.textBoxordres.Name = "textBoxordres";
            this.textBoxordres.TextChanged += new System.EventHandler(this.textBoxordres_TextChanged);
            this.textBoxordres.Enter += new System.EventHandler(this.textBoxordres_Enter);
            // 
            // FGDCHorizontalPair
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.textBoxordres);
            this.Controls.Add(this.textBoxabsres);
            this.Controls.Add(this.labelordres);
            this.Controls.Add(this.labelabsres);
            this.Name = "FGDCHorizontalPair";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label labelabsres;
        private System.Windows.Forms.Label labelordres;
        private System.Windows.Forms.TextBox textBoxabsres;
        private System.Windows.Forms.TextBox textBoxordres;

    }
}
