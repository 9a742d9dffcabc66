using Renritor.Plot.Data;
using Renritor.Plot.Web.Properties;

namespace Renritor.Plot.Web.Components.PlotLibrary.Command
{
	public class PltPreviewCommand : PltCommand
	{
		private PreviewType previewType;

		public PltPreviewCommand(PltPlotLibrary library, string resourceKey, string resourceText, PreviewType previewType)
			: base(library, resourceKey, resourceText)
		{
			this.previewType = previewType;
		}

		protected override void ExecuteCommand()
		{
			// Assumes a selected, tagged node; anything other than a plot does nothing.
			PltTreeNodeTag tag = library.PlotTree.SelectedNode.Tag as PltTreeNodeTag;
			if (tag.NodeItem is IPlot)
			{
				IPlot plot = tag.NodeItem as IPlot;
				PltPreviewPlotForm previewForm = new PltPreviewPlotForm(library, plot, previewType);
				previewForm.Show();
			}
		}
	}
}
