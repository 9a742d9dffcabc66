using System.ComponentModel;
using Renritor.Forms;
using Renritor.Forms.Events;

namespace Renritor.Plot.Web.Components
{
	partial class PltPreviewPlotForm
	{
		private System.ComponentModel.IContainer components;

		/// <summary>
		/// Disposes resources used by the form.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing) {
				if (components != null) {
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		
		/// <summary>
		/// This method is required for Windows Forms designer support.
		/// Do not change the method contents inside the source code editor. The Forms designer might
		/// not be able to load this method if it was changed manually.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PltPreviewPlotForm));
            this.previewPanelContainer = new Renritor.Forms.Panel();
            this.previewPanel = new Renritor.Forms.Panel();
            this.previewPanelContainer.Controls.Add(this.previewPanel);
            resources.ApplyResources(this.previewPanelContainer, "previewPanelContainer");
            this.previewPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            resources.ApplyResources(this.previewPanel, "previewPanel");
            this.ContainerName = "previewPanel";
            this.Controls.Add(this.previewPanelContainer);
            resources.ApplyResources(this, "$this");
		}

		#region Form Controls

		private Renritor.Forms.Panel previewPanelContainer;
		private Renritor.Forms.Panel previewPanel;

		#endregion
	}
}
