namespace Renritor.Plot.Api
{
    /// <summary>
    /// Event Handler to handle TbVariable plot events
    /// </summary>
    /// <param name="sender">The sender</param>
    /// <param name="eventArgs">The event parameters</param>
    public delegate void TbVariablePlotEventHandler(object sender, 
            TbVariablePlotEventArgs eventArgs);
}
