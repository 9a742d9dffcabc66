/*
 * Declares a separate command type that reuses the create-new-plot dialog flow unchanged.
 */
namespace Renritor.Plot.Web.Components.PlotLibrary.Command
{
	public class PltCreateNewPlotWithTemplateCommand : PltCreateNewPlotCommand
	{
		public PltCreateNewPlotWithTemplateCommand(PltPlotLibrary library, string resourceKey, string resourceText)
			: base(library, resourceKey, resourceText)
		{
		}
	}
}
