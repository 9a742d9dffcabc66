namespace Renritor.Plot.Api
{
    /// <summary>
    /// Event Handler to handle Plot rendered events
    /// </summary>
    /// <param name="sender">The sender</param>
    /// <param name="eventArgs">The event parameters</param>
    public delegate void PlotRenderedEventHandler(object sender,
            PltPlotRenderedEventArgs eventArgs);
}
