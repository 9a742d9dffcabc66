using Renritor.Forms;
namespace Renritor.Plot.Web.Components.PlotLibrary
{
    partial class PltPlotLibrary
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private TreeView pltTreeView;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PltPlotLibrary));
            this.pltTreeView = new TreeView();
            // 
            // pltTreeView
            // 
            this.pltTreeView.Dock = System.Windows.Forms.DockStyle.Fill;
            resources.ApplyResources(this.pltTreeView, "pltTreeView");
            this.pltTreeView.MenuFilter = ((System.Collections.Hashtable)(resources.GetObject("pltTreeView.MenuFilter")));
            this.ContainerName = "pltTreeView";
            this.Controls.Add(this.pltTreeView);
            this.Dock = System.Windows.Forms.DockStyle.Fill;
            resources.ApplyResources(this, "$this");
        }

        #endregion
    }
}
