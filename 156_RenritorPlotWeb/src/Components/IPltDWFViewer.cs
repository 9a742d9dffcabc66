namespace Renritor.Plot.Web.Components
{
	/// <summary>
	/// The web rendering of the plot preview's DWF viewer (<see cref="PltDWFViewerWeb"/>); the
	/// preview form sets the viewer's parameters on its control.
	/// </summary>
	public interface IPltDWFViewer
	{
	}
}

// The library's commands and its context menu factory import this namespace; nothing of theirs lies in it.
namespace Renritor.Plot.Web.Components.PlotLibrary.Widgets
{
}
