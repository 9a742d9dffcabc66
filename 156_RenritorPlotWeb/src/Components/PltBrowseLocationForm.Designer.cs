using System;
using Renritor.Forms;
namespace Renritor.Plot.Web.Components
{
    partial class PltBrowseLocationForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private Button cancelButton;
        private Button saveButton;
        private Panel plotLibraryPanel;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PltBrowseLocationForm));
            this.cancelButton = new Button();
            this.saveButton = new Button();
            this.plotLibraryPanel = new Panel();
            // 
            // cancelButton
            // 
            resources.ApplyResources(this.cancelButton, "cancelButton");
            this.cancelButton.Click += new System.EventHandler(this.CancelButtonClicked);
            // 
            // saveButton
            // 
            this.saveButton.Enabled = false;
            resources.ApplyResources(this.saveButton, "saveButton");
            this.saveButton.Click += new System.EventHandler(this.SaveButtonClicked);
            // 
            // plotLibraryPanel
            // 
            resources.ApplyResources(this.plotLibraryPanel, "plotLibraryPanel");
            this.ContainerName = "plotLibraryPanel";
            // 
            // PltBrowseLocationForm
            // 
            this.Controls.Add(this.cancelButton);
            this.Controls.Add(this.saveButton);
            this.Controls.Add(this.plotLibraryPanel);
            resources.ApplyResources(this, "$this");
        }

        #endregion
    }
}
