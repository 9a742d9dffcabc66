using System;
using System.ComponentModel;

namespace Renritor.Plot.Web.Components
{
	partial class PltSelectScaleForm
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PltSelectScaleForm));
            this.scaleListBox = new Renritor.Forms.ListBox();
            this.cancelButton = new Renritor.Forms.Button();
            this.selectButton = new Renritor.Forms.Button();
            //
            // scaleListBox
            //
            ((Renritor.Forms.ListBox)(this.scaleListBox)).AllowSelectionChangedEvent = true;
            resources.ApplyResources(this.scaleListBox, "scaleListBox");
            this.scaleListBox.SelectionChanged += new Renritor.Forms.Events.ListEventHandler(this.ScaleListBoxSelectionChanged);
            //
            // cancelButton
            //
            resources.ApplyResources(this.cancelButton, "cancelButton");
            this.cancelButton.Click += new System.EventHandler(this.CancelButtonClicked);
            //
            // selectButton
            //
            ((Renritor.Forms.Control)(this.selectButton)).Enabled = false;
            resources.ApplyResources(this.selectButton, "selectButton");
            this.selectButton.Click += new System.EventHandler(this.SelectButtonClicked);
            //
            // PltSelectScaleForm
            //
            this.ContainerName = "selectButton";
            this.Controls.Add(this.scaleListBox);
            this.Controls.Add(this.cancelButton);
            this.Controls.Add(this.selectButton);
            resources.ApplyResources(this, "$this");
		}
		#region Form Controls

		private Forms.ListBox scaleListBox;
		private Forms.Button cancelButton;
		private Forms.Button selectButton;

		#endregion
	}
}
