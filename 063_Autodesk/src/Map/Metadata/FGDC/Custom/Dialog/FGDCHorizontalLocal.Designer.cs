namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    partial class FGDCHorizontalLocal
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
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FGDCHorizontalLocal));
            this.labelLocalDescription = new System.Windows.Forms.Label();
            this.labelLocalGeographicInformation = new System.Windows.Forms.Label();
            this.textBoxLocalDescription = new System.Windows.Forms.TextBox();
            this.textBoxLocalGeographicInformation = new System.Windows.Forms.TextBox();
            this.SuspendLayout();
            // 
            // labelLocalDescription
            // 
            resources.ApplyResources(this.labelLocalDescription, "labelLocalDescription");
            this.labelLocalDescription.Name = "labelLocalDescription";
            // 
            // labelLocalGeographicInformation
            // 
            resources.ApplyResources(this.labelLocalGeographicInformation, "labelLocalGeographicInformation");
            this.labelLocalGeographicInformation.Name = "labelLocalGeographicInformation";
            // 
            // textBoxLocalDescription
            // 
            this.textBoxLocalDescription.AcceptsReturn = true;
            resources.ApplyResources(this.textBoxLocalDescription, "textBoxLocalDescription");
            this.textBoxLocalDescription.Name = "textBoxLocalDescription";
            this.textBoxLocalDescription.Enter += new System.EventHandler(this.textBoxLocalDescription_Enter);
            // 
            // textBoxLocalGeographicInformation
            // 
            this.textBoxLocalGeographicInformation.AcceptsReturn = true;
            resources.ApplyResources(this.textBoxLocalGeographicInformation, "textBoxLocalGeographicInformation");
            this.textBoxLocalGeographicInformation.Name = "textBoxLocalGeographicInformation";
            this.textBoxLocalGeographicInformation.Enter += new System.EventHandler(this.textBoxLocalGeographicInformation_Enter);
            // 
            // FGDCHorizontalLocal
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.textBoxLocalGeographicInformation);
            this.Controls.Add(this.textBoxLocalDescription);
            this.Controls.Add(this.labelLocalGeographicInformation);
            this.Controls.Add(this.labelLocalDescription);
            this.Name = "FGDCHorizontalLocal";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.Label labelLocalDescription;
        private System.Windows.Forms.Label labelLocalGeographicInformation;
        private System.Windows.Forms.TextBox textBoxLocalDescription;
        private System.Windows.Forms.TextBox textBoxLocalGeographicInformation;
    }
}
