namespace Renritor.Plot.Api
{
    /// <summary>
    /// Event Handler to handle display model loaded events
    /// </summary>
    /// <param name="sender">The sender</param>
    /// <param name="eventArgs">The event parameters</param>
    public delegate void DisplayModelMapLoadedEventHandler(object sender,
            DisplayModelMapLoadedEventArgs eventArgs);
}
