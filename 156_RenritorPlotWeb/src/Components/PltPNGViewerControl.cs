/*
 * Holds two Guids for the web PNG preview and hands rendering to PltPNGViewerWeb, which reads them
 * through the properties when the page renders.
 */
using Renritor.Forms;
using Renritor.Forms.Ui.Web;
using System;

namespace Renritor.Plot.Web.Components
{
	public class PltPNGViewerControl : UserControl
	{
		private String binaryStreamGuid;
		private String generatePrintPictureGuid;
		private System.ComponentModel.IContainer components;

		public PltPNGViewerControl(String binaryStreamGuid, String generatePrintPictureGuid)
		{
			// Under any other product the constructor throws NotImplementedException before any
			// field is set.
			if (Config.ProductInfo.CurrentlyRunning != Config.Product.GeoWeb)
			{
				throw new System.NotImplementedException("This control supports only Web!");
			}

			this.binaryStreamGuid = binaryStreamGuid;
			this.generatePrintPictureGuid = generatePrintPictureGuid;
			// The renderer is attached before InitializeComponent. Guid properties set later still
			// reach the output, since they are read at render time.
			Gui = new PltPNGViewerWeb(this);

			InitializeComponent();
		}

		public String BinaryStreamGuid
		{
			get { return binaryStreamGuid; }
			set { binaryStreamGuid = value; }
		}

		public String GeneratePrintPictureGuid
		{
			get { return generatePrintPictureGuid; }
			set { generatePrintPictureGuid = value; }
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			ContainerName = "PltPNGViewerControl";
		}
	}
}
