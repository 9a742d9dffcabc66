using Autodesk.AutoCAD.PlottingServices;

namespace Renritor.Plot.Api
{
    public partial class PltPlotter
    {
        /// <summary>
        /// Reads from the device's configuration whether it plots to a file, to paper, or both.
        /// </summary>
        private void CheckSupportedCaps()
        {
            PlotConfig config = PlotConfigManager.SetCurrentConfig( plotterName );
            isPlotSupported = config.PlotToFileCapability != PlotToFileCapability.NoPlotToFile;
            isPaperSupported = config.PlotToFileCapability != PlotToFileCapability.MustPlotToFile;
        }
    }
}
