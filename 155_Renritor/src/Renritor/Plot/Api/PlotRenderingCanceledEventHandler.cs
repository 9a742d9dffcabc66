namespace Renritor.Plot.Api
{
    /// <summary>
    /// Event Handler to handle Plot rendering canceled events
    /// </summary>
    /// <param name="sender">The sender</param>
    /// <param name="eventArgs">The event parameters</param>
    public delegate void PlotRenderingCanceledEventHandler(object sender,
            PltPlotRenderingCanceledEventArgs eventArgs);
}
