/*
 * Opens a preview form of the chosen type for the plot selected in the library tree. A new form is
 * created on every execution, so repeated runs open separate previews.
 */
using Renritor.Plot.Data;
using Renritor.Plot.Web.Properties;

namespace Renritor.Plot.Web.Components.PlotLibrary.Command
{
	public class PltPreviewCommand : PltCommand
	{
		/// <summary>
		/// Passed unchanged to each preview form this command opens.
		/// </summary>
		private PreviewType previewType;

		public PltPreviewCommand(PltPlotLibrary library, string resourceKey, string resourceText, PreviewType previewType)
			: base(library, resourceKey, resourceText)
		{
			this.previewType = previewType;
		}

		protected override void ExecuteCommand()
		{
			// Anything other than a selected, tagged plot node does nothing.
			if (library.PlotTree.SelectedNode == null)
				return;
			PltTreeNodeTag tag = library.PlotTree.SelectedNode.Tag as PltTreeNodeTag;
			if (tag != null && tag.NodeItem is IPlot)
			{
				IPlot plot = tag.NodeItem as IPlot;
				PltPreviewPlotForm previewForm = new PltPreviewPlotForm(library, plot, previewType);
				previewForm.Show();
			}
		}
	}
}
