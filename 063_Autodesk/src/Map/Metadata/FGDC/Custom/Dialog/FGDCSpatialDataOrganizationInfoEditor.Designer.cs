namespace Autodesk.Map.Metadata.FGDC.Custom.Dialog
{
    partial class FGDCSpatialDataOrganizationInfoEditor
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Release resources being used.
        /// </summary>
        /// <param name="disposing">True if managed resources should be disposed; otherwise, false.</param>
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
        /// Required method for Designer support.
        /// 
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FGDCSpatialDataOrganizationInfoEditor));
            this.SuspendLayout();
            // 
            // FGDCSpatialDataOrganizationInfoEditor
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Name = "FGDCSpatialDataOrganizationInfoEditor";
            this.ResumeLayout(false);

        }

        #endregion

    }
}
