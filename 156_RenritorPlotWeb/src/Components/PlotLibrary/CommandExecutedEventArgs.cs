using System;

using Renritor.Plot.Web.Components.PlotLibrary.Command;

namespace Renritor.Plot.Web.Components.PlotLibrary
{
    /// <summary>
    /// Event arguments for the PlotLibraryWebControl's CommandExecuted event.
    /// This is fired anytime a command is executed in the control.
    /// </summary>
    public class CommandExecutedEventArgs : EventArgs
    {
        /// <summary> The command associated with this event </summary>
        private IPltCommand command;

        /// <summary>
        /// Constructor for command executed arguments
        /// </summary>
        /// <param name="command">The command to report with this event</param>
        public CommandExecutedEventArgs(IPltCommand command)
        {
            // Record command data
            this.command = command;
        }

        /// <summary>
        /// The command associated with this event
        /// </summary>
        public IPltCommand Command { get { return command; } }
    }
}
